''' <summary>
''' The check-out and flag files beside a specification cannot be reached.
''' </summary>
Public Class CannotAccessBinaryLocationException
    Inherits Exception

    Private _filePath As String

    Public Sub New(ByVal filePath As String)
        MyBase.New()
        Me._filePath = filePath
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return String.Format("The check-out files of the specification cannot be reached at the path {0}", _filePath)
        End Get
    End Property
End Class
