''' <summary>
''' Adds no members; all data access is inherited from BaseRepository.
''' </summary>
Public Class OptionsRepository
    Inherits BaseRepository(Of Options)

#Region "Constructor"
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

End Class
