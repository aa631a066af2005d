''' <summary>
''' Tells the user that an update is available, with links to its information and download pages.
''' </summary>
Public Class frmUpdateWindow

    Private m_objOnlineUpdates As clsQUAVOVEXOnlineUpdates

    Public Sub New(ByVal objOnlineUpdates As clsQUAVOVEXOnlineUpdates)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_objOnlineUpdates = objOnlineUpdates
        lblVersion.Text = String.Format(lblVersion.Text, m_objOnlineUpdates.CurrentVersionNo)
        linkInfo.Enabled = m_objOnlineUpdates.InfoURL <> ""
        linkDownload.Enabled = m_objOnlineUpdates.UpdateURL <> ""
    End Sub

    Private Sub linkInfo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkInfo.LinkClicked
        System.Diagnostics.Process.Start(m_objOnlineUpdates.InfoURL)
    End Sub

    Private Sub linkDownload_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkDownload.LinkClicked
        System.Diagnostics.Process.Start(m_objOnlineUpdates.UpdateURL)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
