''' <summary>
''' Tools > Options: how annotation texts are cased (kept in the user settings key
''' Options\Format, which LoadOptionsFromReg reads).
''' </summary>
Friend Class frmOptions

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Reads the stored value first, so the form opens showing the current setting.
        LoadOptionsFromReg()
        Select Case g_enOptionAnnotationFormat
            Case enOptionAnnotationFormat.CamelCase : rbCamelCase.Checked = True
            Case enOptionAnnotationFormat.UpperCase : rbUpperCase.Checked = True
            Case enOptionAnnotationFormat.LowerCase : rbLowerCase.Checked = True
            ' Any stored value that is not a known format shows as "as source document".
            Case Else : rbAsSource.Checked = True
        End Select
    End Sub

    Friend Sub SaveOptions()
        ' AsSourceDocument is the default when none of the other three buttons is checked.
        Dim enFormat As enOptionAnnotationFormat = enOptionAnnotationFormat.AsSourceDocument
        If rbCamelCase.Checked Then enFormat = enOptionAnnotationFormat.CamelCase
        If rbUpperCase.Checked Then enFormat = enOptionAnnotationFormat.UpperCase
        If rbLowerCase.Checked Then enFormat = enOptionAnnotationFormat.LowerCase
        ' Stored as a DWORD under Options\Format.
        SetKeyValue("Options", "Format", CInt(enFormat), REG_DWORD)
        ' Reloading updates g_enOptionAnnotationFormat to match what was just written.
        LoadOptionsFromReg()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        SaveOptions()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
