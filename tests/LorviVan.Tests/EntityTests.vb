Imports LorviVan.Domain
Imports LorviVan.Repositories
Imports Xunit

Public Class EntityTests

    <Fact>
    Public Sub OpenJobFileAndReadEntity()
        Using job As New JobFile
            Dim objEntity As Entity = EntityRepository.GetEntityByID(job.Url, JobFile.ClauseID)
            Assert.Equal("Bricks", objEntity.Title)
        End Using
    End Sub

End Class
