' Binds space records to a specification and connection; everything else comes from the base
' repository.
Imports System.Data
Imports DorvaBex.Factories

Public Class SpaceRepository
    Inherits BaseRepository(Of DorvaBex.Space)

    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

End Class
