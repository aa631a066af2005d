''' <summary>
''' Application exception whose message-only constructor also writes an Error entry through Logging;
''' the other constructors do not log. ErrorMessage follows the InnerException chain and returns the
''' innermost message. For example, an outer message wrapping "A", which wraps "B", yields "B".
''' </summary>
Public Class DorvaBexException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)

        Logging.WriteLogEntry(Logging.enumItemSeverity.Error, strMessage)
    End Sub

    Public Sub New(ByVal strMessage As String, ByVal objInnerException As Exception)
        MyBase.New(strMessage, objInnerException)
    End Sub

    Public ReadOnly Property ErrorMessage As String
        Get
            ' Used for user error messages - don't re-log the issue
            Dim strErrorMessage As String = Me.Message
            Dim innerException As Exception = Me.InnerException
            While Not innerException Is Nothing
                strErrorMessage = innerException.Message
                innerException = innerException.InnerException
            End While
            Return strErrorMessage
        End Get
    End Property

End Class
