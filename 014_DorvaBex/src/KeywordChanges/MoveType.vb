Namespace KeywordChanges

    ''' <summary>
    ''' How a keyword identifier changed between two versions (NBSID.CalculateMovementType).
    ''' </summary>
    Public Enum MoveType
        SORT_ORDER_CHANGED
        PROMOTE_ONE
        PROMOTE_TWO
        DEMOTE_ONE
        DEMOTE_TWO
        PARENT_CHANGED
        GRANDPARENT_CHANGED
        KEYWORD_CHANGED
    End Enum

End Namespace
