Partial Public Class PreliminaryEntity

    ''' <summary>
    ''' Removes this preliminary clause with the structure; its primary classification item goes
    ''' with it when IncludeRootEntity.
    ''' </summary>
    Public Overloads Sub Remove(ByVal IncludeRootEntity As Boolean, Optional ByVal hardRemove As Boolean = False)
        Me.Remove(New List(Of Guid), True, hardRemove, False, IncludeRootEntity)
    End Sub

End Class
