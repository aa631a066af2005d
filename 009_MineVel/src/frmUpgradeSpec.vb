Public Class frmUpgradeSpec

    Private Sub UpgradeSpec_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InformationIcon.Image = SystemIcons.Warning.ToBitmap
    End Sub

    Public Sub New(strSpecURL As String)

        ' This call is required by the designer.
        InitializeComponent()

        Dim intTitleStart As Integer = strSpecURL.LastIndexOf("\") + 1
        ' Start of the file name is just past the last backslash, and its length runs to the last
        ' dot. For C:\jobs\a.xml the start is 8 and the length is 9 - 8 = 1, giving "a".
        Dim intTitleLength As Integer = strSpecURL.LastIndexOf(".") - intTitleStart
        Me.Text = "Annotator"

        lblCaption.Text = String.Format(lblCaption.Text, "Annotator")

        lblSpecTitle.Text = strSpecURL.Substring(intTitleStart, intTitleLength) ' remove leading \ and .xml or .QUAVOVEX
        lblDateModified.Text = String.Format(lblDateModified.Text, IO.File.GetLastWriteTime(strSpecURL))
    End Sub

End Class
