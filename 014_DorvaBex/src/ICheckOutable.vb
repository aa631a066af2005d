''' <summary>
''' Check-out state; time and lock count are nullable, user and machine are strings.
''' </summary>
Public Interface ICheckOutable

    Property CheckedOutUserId As String

    Property CheckedOutMachine As String

    Property CheckedOutTime As DateTime?

    Property CheckedOutLockCount As Integer?

End Interface
