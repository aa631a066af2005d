''' <summary>
''' Adds no members; all data access is inherited from BaseRepository.
''' </summary>
Public Class ReportRepository
    Inherits BaseRepository(Of Report)

#Region "Constructor"

    Public Sub New(specification As Specification, connection As System.Data.IDbConnection)
        MyBase.New(specification, connection)
    End Sub

#End Region


End Class
