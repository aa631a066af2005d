''' <summary>
''' Holds a validation result: GUIDs of out-of-date updates in a list that starts empty, and three
''' staleness flags that default to False.
''' </summary>
Public Class OutstandingValidateSummary
    Public Enum SourceType

        NotSet = 0
        QUAVOVEX
        OfficeMaster

    End Enum

    Public Property OutOfDateUpdateIDs As New List(Of Guid)
    Public Property OutOfDateWithQUAVOVEX As Boolean
    Public Property OutOfDateWithOfficeMaster As Boolean
    Public Property OutOfDateWithOfficeMasterAgainstQUAVOVEX As Boolean


End Class
