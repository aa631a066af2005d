''' <summary>
''' Base repository bound to Classification objects; it adds no queries of its own.
''' </summary>
Public Class ClassificationRepository
    Inherits BaseRepository(Of Classification)

    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

End Class
