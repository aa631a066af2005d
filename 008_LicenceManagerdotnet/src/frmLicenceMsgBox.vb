''' <summary>
''' The licence expiry and grace-period box: up to four message lines, a link to the support area,
''' a help line and a Yes/No question. CheckBox1 ("do not remind me") shows only when autoTick is
''' set. ShowDialog returns Yes or No.
''' </summary>
Public Class frmLicenceMsgBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend and WithEvents, so code in the same assembly can read Checked after ShowDialog
    ''' returns. It is hidden unless autoTick was passed.
    ''' </summary>
    Friend WithEvents CheckBox1 As New CheckBox
    Friend WithEvents lnkMore As New LinkLabel
    Private ReadOnly m_picIcon As New PictureBox
    Private ReadOnly m_lblMessage As New Label
    Private ReadOnly m_lblHelp As New Label
    Private ReadOnly m_lblQuestion As New Label
    Private ReadOnly m_btnYes As New Button
    Private ReadOnly m_btnNo As New Button

    Public Sub New(ByVal msg1 As String, ByVal msg2 As String, ByVal msg3 As String, ByVal msg4 As String, ByVal helpMsg As String, ByVal title As String, ByVal question As String, ByVal autoTick As Boolean, ByVal status As String)
        Text = STR_COMPONENT_NAME
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(460, 300)

        ' The status arrives as text and is compared with the enum member names. "LicenceExpired"
        ' gets the error icon and "LicenceInGracePeriod" the warning icon. Any other text,
        ' including "", gets the information icon.
        If status = LicenceStatus.LicenceExpired.ToString Then
            m_picIcon.Image = SystemIcons.Error.ToBitmap
        ElseIf status = LicenceStatus.LicenceInGracePeriod.ToString Then
            m_picIcon.Image = SystemIcons.Warning.ToBitmap
        Else
            m_picIcon.Image = SystemIcons.Information.ToBitmap
        End If
        m_picIcon.SetBounds(12, 12, 32, 32)

        ' Empty lines after msg1 are dropped, so no gaps are left. For example, msg1 "A", msg2 "",
        ' msg3 "B" and msg4 "" give "A", one blank line, then "B".
        Dim strMessage As String = msg1
        For Each strLine As String In New String() {msg2, msg3, msg4}
            If strLine <> "" Then strMessage &= vbCrLf & vbCrLf & strLine
        Next
        m_lblMessage.Text = strMessage
        m_lblMessage.SetBounds(56, 12, 392, 160)
        lnkMore.Text = title
        lnkMore.SetBounds(56, 176, 392, 18)
        m_lblHelp.Text = helpMsg
        m_lblHelp.SetBounds(56, 198, 392, 18)
        m_lblQuestion.Text = question
        m_lblQuestion.SetBounds(56, 220, 392, 18)
        CheckBox1.Text = "Do not remind me again"
        CheckBox1.Visible = autoTick
        CheckBox1.SetBounds(56, 264, 200, 20)
        m_btnYes.Text = "Yes"
        ' Setting DialogResult on the buttons makes a click close the dialog, and ShowDialog
        ' returns that value without a handler. AcceptButton maps Enter to Yes and CancelButton
        ' maps Escape to No.
        m_btnYes.DialogResult = DialogResult.Yes
        m_btnYes.SetBounds(292, 262, 75, 24)
        m_btnNo.Text = "No"
        m_btnNo.DialogResult = DialogResult.No
        m_btnNo.SetBounds(373, 262, 75, 24)
        AcceptButton = m_btnYes
        CancelButton = m_btnNo
        Controls.AddRange(New Control() {m_picIcon, m_lblMessage, lnkMore, m_lblHelp, m_lblQuestion, CheckBox1, m_btnYes, m_btnNo})
    End Sub

    ' Opens the support area named in the current support message.
    Private Sub lnkMore_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkMore.LinkClicked
        Dim objMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(STR_SOFTWARE_SUPPORT_MESSAGE, "www\.[^\s]+/")
        If objMatch.Success Then
            Try
                ' A failure to start the browser is swallowed, so the dialog stays open and
                ' usable.
                Process.Start("http://" & objMatch.Value)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
