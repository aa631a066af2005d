' Binds space-entity link records to a specification and connection; all other behaviour is
' inherited from the base repository.
Imports System.Data
Imports DorvaBex.Factories

Public Class SpaceEntityLinkInfoRepository
    Inherits BaseRepository(Of DorvaBex.SpaceEntityLinkInfo)

    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

End Class
