''' <summary>
''' Dialog that collects a code, title and cost for a new contract item. The caller can preset the
''' fields and read them back through the properties. OK runs every check and closes with an OK
''' result only when all of them pass. Cancel closes straight away without checking anything.
''' </summary>
Public Class frmNewContractItem

    ' Identifier
    Friend Property VisibleKey() As String
        Get
            Return txtCode.Text
        End Get
        Set(ByVal Value As String)
            txtCode.Text = Value
        End Set
    End Property

    ' Title
    Friend Property Title() As String
        Get
            Return txtTitle.Text
        End Get
        Set(ByVal Value As String)
            txtTitle.Text = Value
        End Set
    End Property

    ' Cost
    Friend Property Cost() As Decimal
        Get
            Dim decCost As Decimal
            ' If the text does not parse as a decimal, Cost reads as 0. Blank input or "abc" gives
            ' 0, so callers cannot tell bad input from a real zero.
            If Decimal.TryParse(txtCost.Text, decCost) Then
                Return decCost
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            ' CStr uses the current culture, matching Decimal.TryParse in the getter, so a set
            ' value reads back unchanged.
            txtCost.Text = CStr(value)
        End Set
    End Property

    Friend Sub SetCurrencySymbol(ByVal strCurrency As String)
        lblCurrenySymbol1.Text = strCurrency
    End Sub

    Private Sub frmNewContractItem_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' code to draw lines underneath Cancel and OK buttons
        Using lineColor As Pen = New Pen(Color.FromArgb(165, 172, 178))
            ' Draws a horizontal line at y=115 from x=15 to x=305 in client coordinates; the Using
            ' block disposes the pen.
            e.Graphics.DrawLine(lineColor, 15, 115, 305, 115)
        End Using
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Every check runs even after one fails, so the user may see several messages in a row;
        ' the form stays open unless all pass.
        Dim boolValid As Boolean = True

        ' Check if Code is 00 or PS
        If txtCode.Text = "00" OrElse txtCode.Text = "PS" Then
            MessageBox.Show("The key 00 is not allowed. This is an QUAVOVEX reserved key.", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            boolValid = False
        End If

        ' Check if Title is empty
        If String.IsNullOrEmpty(txtTitle.Text) Then
            MessageBox.Show("Please enter a title before attempting to create a new contract.", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            boolValid = False
        End If

        If txtTitle.Text = "Preliminaries" OrElse txtTitle.Text = "Provisional Sums" Then
            MessageBox.Show("The key PS is not allowed. This is an QUAVOVEX reserved key.", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            boolValid = False
        End If

        ' Close if all validation passes
        If boolValid Then
            ' Setting DialogResult lets the caller of ShowDialog see OK before reading the
            ' properties.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close form ** do not check fields
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
