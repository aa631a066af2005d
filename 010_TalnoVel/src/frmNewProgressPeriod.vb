Public Class frmNewProgressPeriod

    Friend ReadOnly Property NewPPColumnName() ' Return name of new column
        Get
            NewPPColumnName = txtPPTitle.Text
        End Get
    End Property

    Public Sub New(Optional strPreviousTitle As String = Nothing)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' If edit mode
        If Not String.IsNullOrEmpty(strPreviousTitle) Then
            ' A non-empty previous title means editing an existing period; null or empty keeps add
            ' mode.
            Me.Text = "Amend progress period"
            txtPPTitle.Text = strPreviousTitle
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Make sure they've entered a title
        If String.IsNullOrEmpty(txtPPTitle.Text) Then
            MessageBox.Show("Please enter the progress period description", My.Settings.NBSCT_APPLICATION_TITLE, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtPPTitle.Focus()
            txtPPTitle.SelectAll()
            Exit Sub
        End If

        ' DialogResult stays unset until the description is non-empty, so a failed check leaves
        ' the dialog open.
        btnOK.DialogResult = Windows.Forms.DialogResult.OK
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
