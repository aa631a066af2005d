''' <summary>
''' Base repository bound to ContractLinkInfo objects; it adds no queries of its own.
''' </summary>
Public Class ContractLinkInfoRepository
    Inherits BaseRepository(Of ContractLinkInfo)

    Public Sub New(ByVal objSpec As Specification, ByVal objConn As IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

End Class
