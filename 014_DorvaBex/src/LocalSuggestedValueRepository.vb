''' <summary>
''' Repository for LocalSuggestedValue records; it declares only a constructor and relies wholly on
''' the base repository.
''' </summary>
Public Class LocalSuggestedValueRepository
    Inherits BaseRepository(Of LocalSuggestedValue)

#Region "Constructor"
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

End Class
