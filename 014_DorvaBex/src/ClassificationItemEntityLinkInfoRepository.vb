' Repository for ClassificationItemEntityLinkInfo records, relying entirely on BaseRepository's
' inherited get, list, insert, update and delete behavior.
Imports System.Data.SQLite

Public Class ClassificationItemEntityLinkInfoRepository
    Inherits BaseRepository(Of ClassificationItemEntityLinkInfo)

    Public Sub New(objSpec As Specification, objConn As IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

End Class
