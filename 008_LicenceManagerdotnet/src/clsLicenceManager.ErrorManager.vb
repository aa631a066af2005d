Partial Public Class clsLicenceManager

    ''' <summary>
    ''' Reports an error caught by a public method: it is traced, and shown unless dialogs are hidden.
    ''' </summary>
    Private Sub ErrorManager(ByVal ex As Exception)
        Dim strMessage As String = ex.Message
        If TypeOf ex Is clsLicenceManagerException Then
            strMessage = "Error " & CType(ex, clsLicenceManagerException).ErrorNumber & ": " & strMessage
        End If
        Trace.WriteLine(m_strClassName & ": " & strMessage)
        If Not m_boolHideDialogs Then
            MessageBox.Show(strMessage & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, STR_COMPONENT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

End Class
