''' <summary>
''' Options of the background validate polling. ThreadID is the name of the thread that polls;
''' ConnectionFactory gives that thread a connection cache of its own.
''' </summary>
Public Class ValidateBackgroundPollingOptions

    Private Shared objCurrentOptions As ValidateBackgroundPollingOptions

    Public Property ThreadID As String = "ValidateBackgroundPolling"

    Public Shared ReadOnly Property CurrentOptions As ValidateBackgroundPollingOptions
        Get
            If objCurrentOptions Is Nothing Then objCurrentOptions = New ValidateBackgroundPollingOptions
            Return objCurrentOptions
        End Get
    End Property

End Class
