' Carries the data for one keyword change; Obsolete with True makes any use a compile error.
Namespace KeywordChanges
<Obsolete("This needs refactoring for 1.5 - calls deprecated functionality", True)> _
Public Class KeywordValidateData
    Public NewID As String
    Public FlagType As ValidateUtil.ActionType
    Public NewParentID As Guid
    Public PreviousID As Guid
    Public NewSortOrder As Integer
End Class
End Namespace
