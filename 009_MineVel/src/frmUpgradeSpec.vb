Public Class frmUpgradeSpec

    Private Sub UpgradeSpec_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InformationIcon.Image = SystemIcons.Warning.ToBitmap
    End Sub

    Public Sub New(strSpecURL As String)

        ' This call is required by the designer.
        InitializeComponent()

        Dim intLastBackSlash As Integer = strSpecURL.LastIndexOf("\") + 1
        ' Start of the file name is just past the last backslash, and intLastDot is a length, not
        ' a position. For C:\jobs\a.xml the start is 8 and the length is 9 - 8 = 1, giving "a".
        Dim intLastDot As Integer = strSpecURL.LastIndexOf(".") - intLastBackSlash
        Me.Text = "Annotator"

        lblCaption.Text = String.Format(lblCaption.Text, "Annotator")

        lblSpecTitle.Text = strSpecURL.Substring(intLastBackSlash, intLastDot) ' remove leading \ and .xml or .QUAVOVEX
        lblDateModified.Text = String.Format(lblDateModified.Text, IO.File.GetLastWriteTime(strSpecURL))
    End Sub

End Class
