''' <summary>
''' Creates a spreadsheet from a list of contract items: the user types one item title a line.
''' </summary>
Public Class frmCreateNew
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblItems As New Label
    Friend WithEvents txtItems As New TextBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    ''' <param name="boolShowInTaskbar">whether the wizard has its own taskbar button</param>
    Public Sub New(ByVal boolShowInTaskbar As Boolean)
        Me.Text = "Create new spreadsheet"
        Me.ShowInTaskbar = boolShowInTaskbar
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(400, 300)
        lblItems.SetBounds(10, 10, 380, 20)
        lblItems.Text = "Contract items (one a line):"
        txtItems.SetBounds(10, 35, 380, 220)
        txtItems.Multiline = True
        txtItems.ScrollBars = ScrollBars.Vertical
        txtItems.AcceptsReturn = True
        btnOK.SetBounds(230, 265, 75, 25) : btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnCancel.SetBounds(315, 265, 75, 25) : btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblItems, txtItems, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' The item titles entered, blank lines left out.
    ''' </summary>
    Public ReadOnly Property Items() As ArrayList
        Get
            Dim alItems As New ArrayList
            For Each strLine As String In txtItems.Lines
                If strLine.Trim <> "" Then alItems.Add(strLine.Trim)
            Next
            Return alItems
        End Get
    End Property

End Class
