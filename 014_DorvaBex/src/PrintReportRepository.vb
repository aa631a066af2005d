''' <summary>
''' Binds print report records to a specification and connection, adding nothing beyond the base
''' repository.
''' </summary>
Public Class PrintReportRepository
    Inherits BaseRepository(Of DorvaBex.PrintReport)

    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
End Class
