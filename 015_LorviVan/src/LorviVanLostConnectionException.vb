''' <summary>
''' Class to all domain specific exceptions for the LorviVan.
''' </summary>
''' <remarks></remarks>
Public Class LorviVanLostConnectionException : Inherits ApplicationException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub

    ''' <summary>
    ''' Keeps the underlying failure as InnerException so the original error stays available to
    ''' callers.
    ''' </summary>
    Public Sub New(ByVal strMessage As String, ByVal objInnerException As Exception)
        MyBase.New(strMessage, objInnerException)
    End Sub

End Class
