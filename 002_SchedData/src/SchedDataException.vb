' Application exception with the three standard constructors: no arguments, a message, and a
' message wrapping an inner exception.
Option Explicit On
Option Strict On

Public Class SchedDataException
    Inherits ApplicationException
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
    Public Sub New(ByVal strMessage As String, ByVal ex As Exception)
        MyBase.New(strMessage, ex)
    End Sub
End Class
