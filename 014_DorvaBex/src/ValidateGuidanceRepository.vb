''' <summary>
''' Binds validate guidance records to a specification and connection through the base repository.
''' </summary>
Public Class ValidateGuidanceRepository
    Inherits BaseRepository(Of DorvaBex.ValidateGuidance)

    Public Sub New(ByVal objSpec As Specification, ByVal objConn As System.Data.IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

End Class
