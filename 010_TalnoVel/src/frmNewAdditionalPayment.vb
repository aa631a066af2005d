Public Class frmNewAdditionalPayment

    Friend ReadOnly Property PaymentTitle() As String
        Get
            Return txtTitle.Text
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw text. On an OK close it is numeric and non-zero, and negative values are
    ''' allowed.
    ''' </summary>
    Friend ReadOnly Property PaymentCost() As String
        Get
            Return txtCost.Text
        End Get
    End Property

    Friend Sub SetCurrencySymbol(ByVal strCurrency As String)
        lblCurrenySymbol1.Text = strCurrency
    End Sub

    ''' <summary>
    ''' The designer gives btnOK DialogResult OK, so the form closes after this handler unless a
    ''' failed check resets it to None.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Check if Title is empty -- do not proceed until the user
        ' enters a value for Title
        If String.IsNullOrEmpty(txtTitle.Text) Then
            MessageBox.Show("Please enter an item title", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Pass focus to Title text box
            txtTitle.Focus()
            txtTitle.SelectAll()
            ' Do not close
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        ' Check if Cost is empty -- do not proceed until the user
        ' enters a numeric value for Cost
        If String.IsNullOrEmpty(txtCost.Text) OrElse Not IsNumeric(txtCost.Text) OrElse CDbl(txtCost.Text) = 0 Then
            ' OrElse short-circuits, so CDbl only sees text IsNumeric accepted.
            MessageBox.Show("Please enter a non zero numerical value", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Pass focus to Cost text box
            txtCost.Focus()
            txtCost.SelectAll()
            ' Do not close
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

    End Sub
End Class
