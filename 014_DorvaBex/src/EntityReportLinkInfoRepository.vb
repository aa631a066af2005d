''' <summary>
''' Repository for EntityReportLinkInfo that adds only a constructor passing through to
''' BaseRepository.
''' </summary>
Public Class EntityReportLinkInfoRepository
    Inherits BaseRepository(Of EntityReportLinkInfo)

    Public Sub New(specification As Specification, connection As IDbConnection)
        MyBase.New(specification, connection)
    End Sub
End Class
