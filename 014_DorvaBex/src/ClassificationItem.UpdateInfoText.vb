Partial Public Class ClassificationItem

    ''' <summary>
    ''' "[created date][newline][last user]", in the format Entity and Keyword use; empty without a date.
    ''' </summary>
    Public ReadOnly Property UpdateInfoText() As String Implements IHasUserGuidance.UpdateInfoText
        Get
            If Not Me.CreatedDate.HasValue Then Return String.Empty
            Dim strInfoText As String = Me.CreatedDate.Value.ToString("dd/MM/yyyy")
            If Not String.IsNullOrEmpty(Me.LastModifiedUserId) Then strInfoText &= Environment.NewLine & Me.LastModifiedUserId
            Return strInfoText
        End Get
    End Property

End Class

Partial Public Class ClassificationItem

    ''' <summary>
    ''' The validate flag of guidance that adds a clause.
    ''' </summary>
    Private Const quavovexVFAddClause As Integer = ValidateGuidance.enumValidateFlagType.ClauseAdded

End Class
