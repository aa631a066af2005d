''' <summary>
''' Binds validate polling records to a specification and connection through the base repository.
''' </summary>
Public Class ValidatePollRepository
    Inherits BaseRepository(Of DorvaBex.ValidatePolling)

    Public Sub New(ByVal objSpec As Specification, ByVal objConn As System.Data.IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

End Class
