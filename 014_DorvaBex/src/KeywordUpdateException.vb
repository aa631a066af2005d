' An exception for keyword update failures, with the three usual constructors passed through to
' Exception; Obsolete with True blocks any use at compile time.
Imports System

<Obsolete("This needs refactoring for 1.5 - calls deprecated functionality", True)>
Public Class KeywordUpdateException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub 'New

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub 'New

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub 'New

End Class
