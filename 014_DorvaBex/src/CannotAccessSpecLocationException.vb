''' <summary>
''' Builds its Message from the stored path whenever it is read, instead of passing a message to the
''' base Exception constructor.
''' </summary>
Public Class CannotAccessSpecLocationException
    Inherits Exception

    Private _filePath As String

    Public Sub New(ByVal filePath As String)
        MyBase.New()
        Me._filePath = filePath
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return String.Format("The specification file cannot be found at the path {0}", _filePath)
        End Get
    End Property
End Class
