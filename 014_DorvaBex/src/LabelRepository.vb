''' <summary>
''' Repository for Label records; only the constructor is declared, so everything else is inherited.
''' </summary>
Public Class LabelRepository
    Inherits BaseRepository(Of Label)

#Region "Constructir"
    Public Sub New(objSpec As Specification, objConn As System.Data.IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub
#End Region

End Class
