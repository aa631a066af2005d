''' <summary>
''' Edits one financial (tender) summary line. A user item's code, title, revision and cost can
''' all change; a QUAVOVEX section item keeps the title and revision of its section, so only its
''' cost is editable. TenderItem gives the edited item after OK.
''' </summary>
Public Class frmEditTenderSummaryItem

    Private m_objTenderItem As clsTenderItem

    Public Sub New(ByVal objTenderItem As clsTenderItem)
        InitializeComponent()
        m_objTenderItem = objTenderItem
        txtCode.Text = objTenderItem.Code
        txtTitle.Text = objTenderItem.Title
        txtRevision.Text = objTenderItem.Revision
        txtCost.Text = If(objTenderItem.Cost = 0, "", objTenderItem.Cost.ToString())
        Dim bUserItem As Boolean = objTenderItem.Type = clsTenderItem.enTenderItemType.User
        txtCode.ReadOnly = Not bUserItem
        txtTitle.ReadOnly = Not bUserItem
        txtRevision.ReadOnly = Not bUserItem
    End Sub

    Public ReadOnly Property TenderItem() As clsTenderItem
        Get
            Return m_objTenderItem
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim dblCost As Double
        If txtCost.Text.Trim <> "" AndAlso Not Double.TryParse(txtCost.Text, dblCost) Then
            MsgBox("Please enter the cost as a number.", MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If
        If m_objTenderItem.Type = clsTenderItem.enTenderItemType.User Then
            m_objTenderItem.Code = txtCode.Text
            m_objTenderItem.Title = txtTitle.Text
            m_objTenderItem.Revision = txtRevision.Text
        End If
        m_objTenderItem.Cost = dblCost
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
