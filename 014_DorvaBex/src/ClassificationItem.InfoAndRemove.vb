Partial Public Class ClassificationItem

    ''' <summary>
    ''' The validate flag of guidance that adds a clause.
    ''' </summary>
    Private Const quavovexVFAddClause As Integer = ValidateGuidance.enumValidateFlagType.ClauseAdded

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

    Public ReadOnly Property ParentClassificationID As Guid?
        Get
            Return Me.ParentClassificationItemID
        End Get
    End Property

    ''' <summary>
    ''' Items are listed in the order they were added to the job.
    ''' </summary>
    Public ReadOnly Property AddedInVersion As Date?
        Get
            Return Me.CreatedDate
        End Get
    End Property

    Public ReadOnly Property IsWorkSection As Boolean
        Get
            Return Me.Type = ClassificationItemType.WorkSection
        End Get
    End Property

    ''' <summary>
    ''' "U" for a top item of its classification (a group), else empty.
    ''' </summary>
    Public ReadOnly Property TypeCode As String
        Get
            Return If(Me.ParentClassificationItemID.HasValue, String.Empty, "U")
        End Get
    End Property

    ''' <summary>
    ''' The text a section is searched by: its title.
    ''' </summary>
    Public ReadOnly Property TagValue As String
        Get
            Return Me.Title
        End Get
    End Property

    ''' <summary>
    ''' The notation, which orders items by their place in the hierarchy.
    ''' </summary>
    Public Function GetHierarchicalNumber() As String
        Return Me.Notation
    End Function

    ''' <summary>
    ''' Queues this item to be deleted with the structure.
    ''' </summary>
    Public Overloads Sub Remove(Optional ByVal hardRemove As Boolean = False)
        MyBase.Remove(Nothing, True, hardRemove, False)
    End Sub

End Class
