Imports System.Xml.Linq
Imports LorviVan.Domain
Imports LorviVan.Repositories
Imports Xunit

''' <summary>Schedules, labels, contracts, costs and provisional sums.</summary>
Public Class ScheduleAndCostTests

    <Fact>
    Public Sub ScheduleIsCheckedOutAndListsItsLinkedClause()
        Using job As New JobFile
            Dim objSchedule = Schedule.CreateSchedule(Guid.NewGuid)
            objSchedule.Title = "Door schedule"
            ScheduleRepository.Add(job.Url, objSchedule)
            ' The link is built for the clause and schedule and marked not excluded before it is
            ' stored. The same IDs are passed again to the add call.
            Dim objLink = LinkEntityToSchedule.CreateLinkEntityToSchedule(JobFile.ClauseID, objSchedule.ScheduleID)
            objLink.Excluded = False
            LinkEntityToScheduleRepository.AddLinkEntityToSchedule(job.Url, JobFile.ClauseID, objSchedule.ScheduleID, objLink)
            Assert.Equal("Bricks", Assert.Single(EntityRepository.GetChildEntitiesForScheduleID(job.Url, objSchedule.ScheduleID)).Title)

            ' Checkout comes after linking, and the locked list returns the schedule with ann as
            ' its owner.
            ScheduleRepository.CheckoutSchedule(job.Url, objSchedule, "ann", Environment.MachineName)
            Assert.Equal("ann", Assert.Single(ScheduleRepository.GetAllLockedSchedules(job.Url)).CheckedOutUserID)
        End Using
    End Sub

    ''' <summary>
    ''' The test runs once with no prelims list and once with the same document as prelims, and both
    ''' runs check the same stored body.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub LabelLinksStoreTheCompressedEntityXml(ByVal bAlsoInPrelims As Boolean)
        Using job As New JobFile
            Dim objLabel = Label.CreateLabel(Guid.NewGuid)
            objLabel.Label1 = "Tender"
            LabelRepository.AddLabel(job.Url, objLabel)
            ' The clause ID in the <ID> element ties this XML to the entity that the link is
            ' stored for.
            Dim xdoc = XDocument.Parse("<Sys><Ents><Ent><ID>" & JobFile.ClauseID.ToString() & "</ID></Ent></Ents></Sys>")
            Dim intSize As Integer
            Using objContext = ConnectionFactory.GetObjectContext(job.Url)
                ' The return value equals the length of the stored BodyXml, which is Base64 text,
                ' not the length of the raw XML.
                intSize = LinkLabelToEntityRepository.AddLinkLabelsToEntity(objContext, objLabel.LabelID, New List(Of XDocument) From {xdoc}, If(bAlsoInPrelims, New List(Of XDocument) From {xdoc}, New List(Of XDocument)), job.Url)
            End Using
            Dim objLink = LinkLabelToEntityRepository.GetLinkLabelToEntityByID(job.Url, JobFile.ClauseID, objLabel.LabelID)
            Assert.Equal(objLink.BodyXml.Length, intSize)
            ' BodyXml is undone in reverse order: Base64 to bytes, GZip inflated, then parsed. The
            ' root has a direct <ID> child, as the input's <Ent> element does, so the stored body
            ' is the entity's element rather than the whole document.
            Using zip As New IO.Compression.GZipStream(New IO.MemoryStream(Convert.FromBase64String(objLink.BodyXml)), IO.Compression.CompressionMode.Decompress)
                Using reader As New IO.StreamReader(zip)
                    Assert.Equal(JobFile.ClauseID.ToString(), XElement.Parse(reader.ReadToEnd()).<ID>.Value)
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AlternativeNumberIsFoundByContractNumber()
        Using job As New JobFile
            ' The arguments are the ID, the contract number and the title, and the lookup below
            ' goes by the number.
            Dim objContract = Contract.CreateContract(Guid.NewGuid, "C-2", "Groundworks")
            ContractRepository.AddContract(job.Url, objContract)
            Dim objLink = LinkEntityToContract.CreateLinkEntityToContract(JobFile.ClauseID, objContract.ContractID)
            objLink.AlternativeNum = 3
            LinkEntityToContractRepository.AddLinkEntityToContract(job.Url, JobFile.ClauseID, objContract.ContractID, objLink)
            Assert.Equal(3, LinkEntityToContractRepository.GetAlternativeNumberByEntityIDAndContractNumber(job.Url, JobFile.ClauseID, "C-2"))
            ' A number that matches no contract gives Nothing rather than zero.
            Assert.Null(LinkEntityToContractRepository.GetAlternativeNumberByEntityIDAndContractNumber(job.Url, JobFile.ClauseID, "C-9"))
        End Using
    End Sub

    <Fact>
    Public Sub CostIsSavedAndLinkedToAnEntity()
        Using job As New JobFile
            Dim objCost = Cost.CreateCost(Guid.NewGuid)
            ' Quantity 2 at rate 15.5 makes 31. The test sets Cost1 itself, so this checks that
            ' UpdateCost saves the value, not that the value is computed.
            objCost.Quantity = 2
            objCost.Rate = 15.5
            CostRepository.AddCost(job.Url, objCost)
            objCost.Cost1 = 31
            CostRepository.UpdateCost(job.Url, objCost)
            Assert.Equal(31.0, CostRepository.GetCostByID(job.Url, objCost.CostID).Cost1)

            ' An empty link object is passed. The entity and cost IDs come from the arguments and
            ' are the key used to read it back.
            LinkItemToCostRepository.AddLinkItemToCostForEntity(job.Url, JobFile.ClauseID, objCost.CostID, New LinkItemToCost)
            Assert.NotNull(LinkItemToCostRepository.GetLinkItemToCostByID(job.Url, JobFile.ClauseID, objCost.CostID))
        End Using
    End Sub

    <Fact>
    Public Sub ProvisionalSumIsAssociatedWithAKeyword()
        Using job As New JobFile
            Dim objSum = ProvisionalSum.CreateProvisionalSum(Guid.NewGuid)
            ProvisionalSumRepository.Add(job.Url, objSum)
            ' False associates the sum with the system keyword and True removes that association.
            ' The link is read from both the keyword side and the sum side.
            ProvisionalSumRepository.AssociateProvisionalSumIDWithKeywordID(job.Url, objSum.ProvisionalSumID, JobFile.SystemKeywordID, False)
            Assert.Equal(objSum.ProvisionalSumID, Assert.Single(ProvisionalSumRepository.GetProvisionalSumForKeywordID(job.Url, JobFile.SystemKeywordID)).ProvisionalSumID)
            Assert.Single(KeywordRepository.GetKeywordsForProvisionalSumID(job.Url, objSum.ProvisionalSumID))

            ProvisionalSumRepository.AssociateProvisionalSumIDWithKeywordID(job.Url, objSum.ProvisionalSumID, JobFile.SystemKeywordID, True)
            Assert.Empty(ProvisionalSumRepository.GetProvisionalSumForKeywordID(job.Url, JobFile.SystemKeywordID))
        End Using
    End Sub

End Class
