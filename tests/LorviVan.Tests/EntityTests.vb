Imports LorviVan.Domain
Imports LorviVan.Repositories
Imports Xunit

''' <summary>Reading and updating entities, keywords and classification items; check-out.</summary>
Public Class EntityTests

    ''' <summary>
    ''' Reads the clause JobFile seeds (title Bricks, primary item F10) and checks the update with a
    ''' raw SQL read, so the assertion sees what reached the file rather than an object held in
    ''' memory.
    ''' </summary>
    <Fact>
    Public Sub EntityIsReadAndUpdated()
        Using job As New JobFile
            Dim objEntity As Entity = EntityRepository.GetEntityByID(job.Url, JobFile.ClauseID)
            Assert.Equal("Bricks", objEntity.Title)
            Assert.Equal("F10", objEntity.PrimaryClassificationItem.Notation)

            objEntity.Title = "Facing bricks"
            ' Empty keyword and guidance collections are passed, so the title is the only thing
            ' that differs from what was read.
            EntityRepository.UpdateEntity(job.Url, objEntity, New Dictionary(Of Guid, Keyword), False, False, New List(Of ValidateGuidance))
            Assert.Equal("Facing bricks", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @p0", JobFile.ClauseID))
            ' Both seeded entities have F10 as their primary item, yet the count is 1, so this
            ' lookup does not return every entity under the notation.
            Assert.Equal(1, EntityRepository.GetSystemEntitiesByClassificationItemNotation(job.Url, "F10").Count)
        End Using
    End Sub

    <Fact>
    Public Sub RemovingASystemExcludesItsKeywordsAndTheClauseBelow()
        Using job As New JobFile
            Dim objResults As Hashtable = Nothing
            ' Guid.Empty is passed as the parent. RemoveEntity returns True and fills objResults
            ' by reference. Its EntitiesRemoved entry lists the system first, then the clause
            ' reached through the system's keyword link.
            Assert.True(EntityRepository.RemoveEntity(job.Url, JobFile.SystemID, Guid.Empty, objResults))
            Assert.Equal(New Guid() {JobFile.SystemID, JobFile.ClauseID}, CType(objResults("EntitiesRemoved"), Guid()))
            ' Removal sets Excluded = 1 instead of deleting rows: 2 entities, the system's 1
            ' keyword and its 1 link. SQLite returns count(*) as a Long, hence the L suffix.
            Assert.Equal(2L, job.Scalar("SELECT count(*) FROM Entity WHERE Excluded = 1"))
            Assert.Equal(1L, job.Scalar("SELECT count(*) FROM Keyword WHERE Excluded = 1"))
            Assert.Equal(1L, job.Scalar("SELECT count(*) FROM LinkKeywordToEntity WHERE Excluded = 1"))
        End Using
    End Sub

    <Fact>
    Public Sub SortKeyOfALinkedClauseFollowsKeywordAndLinkOrder()
        Using job As New JobFile
            ' The context is opened inside the JobFile's Using, so it is disposed before
            ' JobFile.Dispose drops the connection and deletes the folder.
            Using objContext = ConnectionFactory.GetObjectContext(job.Url)
                ' With the system as parent and the clause as child, the seeded keyword SortOrder
                ' 1 and link SortOrder 1 give the key "11". With the arguments swapped there is no
                ' link going down, so the key is an empty string.
                Assert.Equal("11", EntityRepository.GetSortKeyForEntity(objContext, JobFile.SystemID, JobFile.ClauseID))
                Assert.Equal("", EntityRepository.GetSortKeyForEntity(objContext, JobFile.ClauseID, JobFile.SystemID))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub KeywordIsReadAndUpdated()
        Using job As New JobFile
            Dim objKeyword As Keyword = KeywordRepository.GetKeywordByID(job.Url, JobFile.SystemKeywordID)
            ' Keyword values are stored as an XML fragment, not plain text.
            Assert.Equal("<Txt>Facing</Txt>", objKeyword.KeywordValue)
            objKeyword.KeywordValue = "<Txt>Common</Txt>"
            ' After the update the keyword is fetched by a second route, its parent entity plus
            ' the seeded QUAVOVEXKeywordID, which shows that both lookups reach the same row.
            KeywordRepository.UpdateKeyword(job.Url, objKeyword, True, New Hashtable, False, False, New List(Of ValidateGuidance))
            Assert.Equal("<Txt>Common</Txt>", KeywordRepository.GetKeywordByQUAVOVEXKeywordID(job.Url, JobFile.SystemID, "F10_U_Tpe").KeywordValue)
        End Using
    End Sub

    <Fact>
    Public Sub ClassificationItemWithAKnownNotationIsNotAddedTwice()
        Using job As New JobFile
            Dim objItem = ClassificationItem.CreateClassificationItem(Guid.NewGuid)
            objItem.Notation = "F11"
            objItem.Title = "Glass block walling"
            ClassificationItemRepository.AddClassificationItem(job.Url, objItem)
            Dim objDuplicate = ClassificationItem.CreateClassificationItem(Guid.NewGuid)
            objDuplicate.Notation = "F11"
            ' The second item has a new ID but the same notation as the first, and the count shows
            ' that only one F11 row is stored.
            ClassificationItemRepository.AddClassificationItem(job.Url, objDuplicate)
            Assert.Equal(1L, job.Scalar("SELECT count(*) FROM ClassificationItem WHERE Notation = 'F11'"))

            ' The item found by notation carries the first item's ID, because updating it changes
            ' what GetClassificationItemByID returns for objItem.
            Dim objStored = ClassificationItemRepository.GetClassificationItemByNotation(job.Url, "F11")
            objStored.Title = "Glass block walls"
            ClassificationItemRepository.UpdateClassificationItem(job.Url, objStored)
            Assert.Equal("Glass block walls", ClassificationItemRepository.GetClassificationItemByID(job.Url, objItem.ClassificationItemID).Title)
        End Using
    End Sub

    <Fact>
    Public Sub CheckedOutEntityIsNotTakenByAnotherUser()
        Using job As New JobFile
            ' Each GetEntityByID call reads a fresh copy, so bob's attempt works from the stored
            ' lock rather than from ann's returned object.
            Dim objMine = EntityRepository.CheckoutEntities(job.Url, New List(Of Entity) From {EntityRepository.GetEntityByID(job.Url, JobFile.ClauseID)}, "ann", Environment.MachineName)
            Assert.Equal("ann", objMine(0).CheckedOutUserId)
            Dim objTheirs = EntityRepository.CheckoutEntities(job.Url, New List(Of Entity) From {EntityRepository.GetEntityByID(job.Url, JobFile.ClauseID)}, "bob", Environment.MachineName)
            ' Bob's checkout returns the entity still held by ann instead of taking it over, and
            ' the locked list still holds exactly one entity.
            Assert.Equal("ann", objTheirs(0).CheckedOutUserId)
            Assert.Single(EntityRepository.GetAllLockedEntities(job.Url))

            ' The release uses the same user and machine that took the lock. Afterwards nothing is
            ' locked.
            EntityRepository.UnCheckoutEntities(job.Url, objMine, "ann", Environment.MachineName)
            Assert.Empty(EntityRepository.GetAllLockedEntities(job.Url))
        End Using
    End Sub

    <Fact>
    Public Sub ExclusiveCheckoutLocksTheWholeJobUntilReleased()
        Using job As New JobFile
            ' One call locks the whole seeded job: both entities, the system's keyword and the
            ' single classification item.
            DocumentRepository.CheckoutAllExclusively(job.Url, "ann", "desk1")
            Assert.Equal(2, EntityRepository.GetAllLockedEntities(job.Url).Count)
            Assert.Equal("ann", job.Scalar("SELECT CheckedOutUserId FROM Keyword WHERE KeywordID = @p0", JobFile.SystemKeywordID))
            Assert.Single(ClassificationItemRepository.GetAllLockedClassificationItems(job.Url))

            ' The release takes only the job path, with no user or machine.
            DocumentRepository.UncheckoutAllExclusively(job.Url)
            Assert.Empty(EntityRepository.GetAllLockedEntities(job.Url))
            Assert.Empty(ClassificationItemRepository.GetAllLockedClassificationItems(job.Url))
        End Using
    End Sub

    <Fact>
    Public Sub CheckoutFromANamedMachineIsReleasedFromIt()
        Using job As New JobFile
            ' Every kind of item is checked out as ann on desk1, which is not this machine's name,
            ' so each release below must match on the given machine name rather than the local
            ' one.
            Dim lstEntities = EntityRepository.CheckoutEntities(job.Url, New List(Of Entity) From {EntityRepository.GetEntityByID(job.Url, JobFile.ClauseID)}, "ann", "desk1")
            KeywordRepository.CheckoutKeywords(job.Url, New List(Of Keyword) From {KeywordRepository.GetKeywordByID(job.Url, JobFile.SystemKeywordID)}, "ann", "desk1")
            Dim objItem = ClassificationItemRepository.Checkout(job.Url, ClassificationItemRepository.GetClassificationItemByID(job.Url, JobFile.WorkSectionID), "ann", "desk1")
            Dim objDocument = DocumentRepository.CheckoutSpec(job.Url, DocumentRepository.GetDocumentByID(job.Url, 1), "ann", "desk1")
            Dim objSchedule = Schedule.CreateSchedule(Guid.NewGuid)
            ScheduleRepository.Add(job.Url, objSchedule)
            ScheduleRepository.CheckoutSchedule(job.Url, objSchedule, "ann", "desk1")

            EntityRepository.UnCheckoutEntities(job.Url, lstEntities, "ann", "desk1")
            ' Keywords are released in one call by user and machine rather than from a list, and
            ' this frees the keyword checked out above.
            KeywordRepository.UnCheckoutAllUniversalKeywords(job.Url, "ann", "desk1")
            ClassificationItemRepository.UnCheckout(job.Url, objItem, "ann", "desk1")
            DocumentRepository.UnCheckoutSpec(job.Url, objDocument, "ann", "desk1")
            ScheduleRepository.UnCheckoutSchedule(job.Url, objSchedule, "ann", "desk1")
            Assert.Empty(EntityRepository.GetAllLockedEntities(job.Url))
            Assert.Empty(ClassificationItemRepository.GetAllLockedClassificationItems(job.Url))
            ' The document lock is read through CheckedOutUserID, which is Nothing once the
            ' document is released.
            Assert.Null(DocumentRepository.GetDocumentByID(job.Url, 1).CheckedOutUserID)
            Assert.Empty(ScheduleRepository.GetAllLockedSchedules(job.Url))
        End Using
    End Sub

    <Fact>
    Public Sub UnlinkingAClassificationItemKeepsTheEntitysPrimaryItem()
        Using job As New JobFile
            Dim objItem = ClassificationItem.CreateClassificationItem(Guid.NewGuid)
            objItem.Notation = "F11"
            ClassificationItemRepository.AddClassificationItem(job.Url, objItem)
            ' Each tuple is a notation and the remove flag: link F11, link F10, then unlink F11.
            ' The final count has no Excluded filter, so it shows that one link row is left in the
            ' table at all, while the primary item stays F10.
            For Each objStep In {("F11", False), ("F10", False), ("F11", True)}
                ClassificationItemRepository.AssociateRangeOfClassificationItemsWithEntity(job.Url, {New KeyValuePair(Of String, Guid)(objStep.Item1, JobFile.ClauseID)}, objStep.Item2)
            Next
            Assert.Equal("F10", EntityRepository.GetEntityByID(job.Url, JobFile.ClauseID).PrimaryClassificationItem.Notation)
            Assert.Equal(1L, job.Scalar("SELECT count(*) FROM LinkEntityToClassificationItem WHERE EntityID = @p0", JobFile.ClauseID))
        End Using
    End Sub

End Class
