Imports LorviVan.Domain
Imports LorviVan.Repositories
Imports Xunit

''' <summary>Reports and the link tables.</summary>
Public Class ReportAndLinkTests

    <Fact>
    Public Sub ReportListsTheEntitiesAssociatedWithIt()
        Using job As New JobFile
            Dim objReport = Report.CreateReport(Guid.NewGuid)
            objReport.ReportName = "Tender report"
            ReportRepository.AddReport(job.Url, objReport)
            ' With False as the last argument the association is created; the same call with True
            ' removes it again.
            EntityRepository.AssociateEntityWithReport(job.Url, JobFile.ClauseID, objReport.ReportID, False)
            ' Assert.Single returns the one element, so the association is checked from the report
            ' side and from the entity side.
            Assert.Equal(JobFile.ClauseID, Assert.Single(EntityRepository.GetChildEntitiesForReportID(job.Url, objReport.ReportID)).EntityID)
            Assert.Equal("Tender report", Assert.Single(ReportRepository.GetChildReportsForEntityID(job.Url, JobFile.ClauseID)).ReportName)

            EntityRepository.AssociateEntityWithReport(job.Url, JobFile.ClauseID, objReport.ReportID, True)
            Assert.Empty(EntityRepository.GetChildEntitiesForReportID(job.Url, objReport.ReportID))
        End Using
    End Sub

    <Fact>
    Public Sub SourceDocumentIsLinkedToAnEntityOnce()
        Using job As New JobFile
            Dim objSourceDocument = SourceDocument.CreateSourceDocument(Guid.NewGuid)
            objSourceDocument.Title = "Site survey"
            SourceDocumentRepository.AddSourceDocument(job.Url, objSourceDocument)
            Dim lstDocuments As New List(Of SourceDocument) From {objSourceDocument}
            ' The same document list is linked twice, with the system as parent and sort order 1.
            ' Only one link is expected, so the second call adds no duplicate.
            LinkSourceDocumentToEntityRepository.AddLinkSourceDocumentsToEntity(job.Url, JobFile.ClauseID, lstDocuments, JobFile.SystemID, 1, Nothing)
            LinkSourceDocumentToEntityRepository.AddLinkSourceDocumentsToEntity(job.Url, JobFile.ClauseID, lstDocuments, JobFile.SystemID, 1, Nothing)
            Assert.Equal(objSourceDocument.SourceID, Assert.Single(LinkSourceDocumentToEntityRepository.GetLinkSourceDocumentToEntityByEntityID(job.Url, JobFile.ClauseID)).SourceID)
        End Using
    End Sub

    <Fact>
    Public Sub KeywordLinkToAnEntityIsRemoved()
        Using job As New JobFile
            ' The seeded link from the system keyword gives a count of 1 before the removal.
            Assert.Equal(1, LinkKeywordToEntityRepository.CountKeywordLinksForEntityID(job.Url, JobFile.ClauseID))
            Dim objChildren() As Guid = Nothing
            ' objChildren is passed by reference for the call's output; only the link count is
            ' checked.
            LinkKeywordToEntityRepository.RemoveLinkKeywordToEntity(job.Url, JobFile.SystemKeywordID, JobFile.ClauseID, objChildren)
            Assert.Equal(0, LinkKeywordToEntityRepository.CountKeywordLinksForEntityID(job.Url, JobFile.ClauseID))
        End Using
    End Sub

End Class
