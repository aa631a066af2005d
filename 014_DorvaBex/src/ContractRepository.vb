''' <summary>
''' Base repository bound to Contract objects; it adds no queries of its own.
''' </summary>
Public Class ContractRepository
    Inherits BaseRepository(Of Contract)

    Public Sub New(ByVal objSpec As Specification, ByVal objConn As IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

End Class
