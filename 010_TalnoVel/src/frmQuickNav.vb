''' <summary>
''' Shows a quick-navigation popup built on a web browser control. Init routes page script calls to
''' the given SpreadSheetManager and sets the title. SetHTML stores markup and loads a page
''' template; when loading finishes, the page's link href is resolved and the stored markup fills
''' the tdContent element. The form hides when it loses focus.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class frmQuickNav

    Private m_strHtml As String

    Public Sub Init(ByRef parent As SpreadSheetManager, strProjectName As String)
        Me.wbQuickNav.ObjectForScripting = parent
        lblScrollBottom.Image = My.Resources.QuickNav_ScrollDn
        lblNavTitle.Text = "Quick Navigation - " & strProjectName
    End Sub

    ''' <summary>
    ''' set the html between the construction dividers
    ''' </summary>
    ''' <param name="value">html to display</param>
    Public Sub SetHTML(value As String)
        ' Kept in a field because the page is not ready for it until DocumentCompleted fires after
        ' Navigate.
        m_strHtml = value
        Me.wbQuickNav.Navigate(QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.ReadFileString, "NBSCT_QuickNavigation.htm"))
    End Sub

    Private Sub wbQuickNav_DocumentCompleted(sender As System.Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbQuickNav.DocumentCompleted
        ' Only the first link element is rewritten, using the same resource call as the page.
        Dim element As HtmlElement = wbQuickNav.Document.GetElementsByTagName("link")(0)
        If Not element Is Nothing AndAlso Not element.DomElement Is Nothing Then
            Dim path As String = element.GetAttribute("href")
            element.SetAttribute("href", QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.ReadFileString, path))
        End If

        Me.wbQuickNav.Document.GetElementById("tdContent").InnerHtml = Me.m_strHtml
    End Sub

    Private Sub frmQuickNav_Deactivate(sender As System.Object, e As System.EventArgs) Handles Me.Deactivate
        Me.Hide()
    End Sub

    Private Sub lblScrollBottom_Click(sender As System.Object, e As System.EventArgs) Handles lblScrollBottom.Click
        Me.wbQuickNav.Focus()
        ' Scrolls by focusing the browser and sending it a Down key press.
        System.Windows.Forms.SendKeys.Send("{DOWN}")
    End Sub
End Class
