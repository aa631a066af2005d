Imports QuadeLix.modMakeResource

Public Class frmItemDetailsWithCost

    ''' <summary>
    ''' Replaces the designer's default "£" on all three cost labels.
    ''' </summary>
    Friend Sub SetCurrencySymbol(ByVal strCurrency As String)
        lblCurrenySymbol1.Text = strCurrency
        lblCurrenySymbol2.Text = strCurrency
        lblCurrenySymbol3.Text = strCurrency
    End Sub

    ''' <summary>
    ''' Focus moves to the agreed cost only when a title is already filled in. Otherwise the title
    ''' box keeps focus as the first tab stop.
    ''' </summary>
    Private Sub frmItemDetailsWithCost_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Set the focus correctly
        If Not String.IsNullOrEmpty(txtTitle.Text) Then

            ' Set the focus to the agreed cost text box
            txtAgreed.Focus()

        End If
    End Sub

    Private Sub llblHelpLink1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblHelpLink1.LinkClicked

        ' Show the help file
        System.Windows.Forms.Help.ShowHelp(Me, MakeResource(enResType.RES_FILE, ""), HelpNavigator.Topic, "CostTrackingInstructionItems.htm")
    End Sub

    ''' <summary>
    ''' Checks run in order (title, then estimated, claimed, agreed cost), and only the first
    ''' failure is reported. A cost box left empty is accepted; only non-empty text that is not
    ''' numeric is rejected.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Make sure that an item title has actually been entered
        If String.IsNullOrEmpty(txtTitle.Text) Then
            MessageBox.Show("Please enter an item title", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtTitle.Focus()
            txtTitle.SelectAll()
            ' The OK button's DialogResult is OK, so without resetting it to None the dialog would
            ' close despite the failed check. The same reset follows each later check.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Return
        End If

        ' If numeric values have been input of not, give validation message
        ' Make sure that a number has actually been entered in estimated cost
        If (Not String.IsNullOrEmpty(txtEstimated.Text)) AndAlso Not (IsNumeric(txtEstimated.Text)) Then
            MessageBox.Show("Please enter a numeric value for the estimated cost", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtEstimated.Focus()
            txtEstimated.SelectAll()
            Me.DialogResult = Windows.Forms.DialogResult.None
            Return
        End If

        ' Make sure that a number has actually been entered in claimed cost
        If (Not String.IsNullOrEmpty(txtClaimed.Text)) AndAlso Not (IsNumeric(txtClaimed.Text)) Then
            MessageBox.Show("Please enter a numeric value for the claimed cost", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtClaimed.Focus()
            txtClaimed.SelectAll()
            Me.DialogResult = Windows.Forms.DialogResult.None
            Return
        End If

        ' Make sure that a number has actually been entered in agreed cost
        If (Not String.IsNullOrEmpty(txtAgreed.Text)) AndAlso Not (IsNumeric(txtAgreed.Text)) Then
            MessageBox.Show("Please enter a numeric value for the agreed cost", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtAgreed.Focus()
            txtAgreed.SelectAll()
            Me.DialogResult = Windows.Forms.DialogResult.None
            Return
        End If
    End Sub
End Class
