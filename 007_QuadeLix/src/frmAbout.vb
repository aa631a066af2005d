''' <summary>
''' An About dialog that shows the product name and version passed to its constructor. On load it
''' fills the label placeholders, then picks an icon and an online-update product name from the
''' product. It creates the update checker with that name and reacts to its GetVersionsCompleted
''' event: it shows a status message, or shows a link built from the checker's info URL. Typing C,
''' A, D in a row on the form raises a conversion error on purpose.
''' </summary>
Public Class frmAbout

    Private WithEvents m_objOnlineUpdates As clsQUAVOVEXOnlineUpdates

    Private m_strUrlLink As String = ""

    Private m_strVersion As String = ""
    Private m_strProduct As String = ""
    ''' <summary>
    ''' Load overwrites this for the three known products, so it must be read only after Load.
    ''' </summary>
    Private m_strOnlineUpdateName As String = "NorroVio"
    Private m_str01KeyCode As String = ""
    Private m_str02KeyCode As String = ""
    Private m_str03KeyCode As String = ""

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Text = "About " & m_strProduct & " - an QUAVOVEX Tool"
        ' {1} is replaced before {0}, so a product name that contains "{1}" is not itself replaced
        ' with the version.
        Me.lblProduct.Text = lblProduct.Text.Replace("{1}", m_strVersion)
        Me.lblProduct.Text = lblProduct.Text.Replace("{0}", m_strProduct)
        Me.lblText.Text = Me.lblText.Text.Replace("{0}", m_strProduct)

        ' Any other product keeps the designer icon and the default "NorroVio" update
        ' name.
        Select Case m_strProduct
            Case "Annotator"
                Me.pbImage.Image = My.Resources.Resources.annotator_48
                m_strOnlineUpdateName = "NorroVio"

            Case "Cost Tracking"
                Me.pbImage.Image = My.Resources.Resources.cost_tracking_48
                m_strOnlineUpdateName = "CostTracking"

            Case "Viewer"
                Me.pbImage.Image = My.Resources.Resources.viewer_48
                m_strOnlineUpdateName = "PrisaNex"

        End Select

        ' This is created after the Select so that it receives the chosen update name. Because the
        ' field is WithEvents, assigning it also wires up the completion handler below.
        m_objOnlineUpdates = New clsQUAVOVEXOnlineUpdates(True, m_strOnlineUpdateName, "")

    End Sub

    Private Sub frmAbout_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        ' Each key-up fills the next empty slot. The first two return at once. The third falls
        ' through to the check, so a sequence is judged every three keys.
        If m_str01KeyCode = "" Then
            m_str01KeyCode = e.KeyCode.ToString
            Exit Sub
        ElseIf m_str02KeyCode = "" Then
            m_str02KeyCode = e.KeyCode.ToString
            Exit Sub
        ElseIf m_str03KeyCode = "" Then
            m_str03KeyCode = e.KeyCode.ToString
        End If

        ' KeyCode.ToString gives names such as "C", which are lowered here, so Shift and Caps Lock
        ' make no difference.
        If m_str01KeyCode.ToLower = "c" And m_str02KeyCode.ToLower = "a" And m_str03KeyCode.ToLower = "d" Then
            ' Cause a deliberate error to test the symbol server
            Dim intRtn As Integer = CInt("Deliberate Crash")
        Else
            ' On any other three keys, all slots are cleared so counting starts again from the
            ' next key.
            m_str01KeyCode = ""
            m_str02KeyCode = ""
            m_str03KeyCode = ""
        End If

    End Sub

    Private Sub m_objOnlineUpdates_GetVersionsCompleted() Handles m_objOnlineUpdates.GetVersionsCompleted

        Select Case m_objOnlineUpdates.SoftwareUpdateAvailable

            Case clsQUAVOVEXOnlineUpdates.enUpdate.Unknown
                Me.lblNoUpdate.Text = "Update information not available"

            Case clsQUAVOVEXOnlineUpdates.enUpdate.None
                Me.lblNoUpdate.Text = "Your software is currently up to date"

            Case clsQUAVOVEXOnlineUpdates.enUpdate.Available
                ' Software Update Available !!
                Me.lblNoUpdate.Visible = False
                Me.linkUpdateAvailable.Visible = True

                ' For example, with info URL "U", name "PrisaNex" and version "2.1", this gives
                ' "U?Product=PrisaNex&Version=2.1&KeyString=" followed by the volume serial. No
                ' part is URL-encoded.
                Dim strOnlineInfoUrl As String = String.Format("{0}?Product={1}&Version={2}&KeyString={3}",
                                            m_objOnlineUpdates.InfoURL,
                                            m_strOnlineUpdateName,
                                            m_strVersion,
                                            modCommon.GetVolumeSerial(""))

                m_strUrlLink = strOnlineInfoUrl

                Me.linkUpdateAvailable.Text = "Update available for QUAVOVEX Tools"

        End Select

    End Sub

    Private Sub linkUpdateAvailable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkUpdateAvailable.LinkClicked
        ' m_strUrlLink stays empty unless the Available case ran, which is also the only place
        ' this code makes the link visible.
        System.Diagnostics.Process.Start(m_strUrlLink)
    End Sub

    Public Sub New(ByVal strProduct As String, ByVal strVersion As String)
        ' Constructor - Show About Form

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_strProduct = strProduct
        ' Load reads these two fields, so they must be set here, before the form is shown.
        m_strVersion = strVersion

    End Sub

    Private Sub lblWebLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblWebLink.LinkClicked
        System.Diagnostics.Process.Start("http://www.toolsvendor.example")
    End Sub

    Private Sub lblMailLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblMailLink.LinkClicked
        System.Diagnostics.Process.Start("mailto:info@toolsvendor.example")
    End Sub

End Class
