''' <summary>
''' Common shape for schedule objects: a read-only ID and a settable title.
''' </summary>
Public Interface iSDschedObject
    ReadOnly Property ID() As String
    Property Title() As String
End Interface
