Imports DorvaBex
Imports Xunit

Public Class KeywordAndClassificationTests

    <Fact>
    Public Sub InsertNewKeywordAfter_ThenMoveItUp_SaveAll_WritesTheNewOrder()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim system As Entity = spec.GetEntityByID(TestJob.SystemID)
            spec.CacheAccessor.LoadEntityIntoCache(system)
            Dim description As Keyword = spec.GetKeywordByID(TestJob.SystemKeywordID)

            ' The inserted keyword gets the next SortOrder: if the description is at n, the new
            ' one is at n + 1. MoveKeywordUp then puts it above the description, and the saved
            ' rows must show that order.
            Dim added As Keyword = description.InsertNewKeywordAfter(New List(Of Guid) From {TestJob.SystemID}, False)
            Assert.Equal(description.SortOrder.Value + 1, added.SortOrder.Value)
            added.MoveKeywordUp()
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.True(CInt(job.Scalar("SELECT SortOrder FROM Keyword WHERE KeywordID = @id", "@id", added.KeywordID)) <
                        CInt(job.Scalar("SELECT SortOrder FROM Keyword WHERE KeywordID = @id", "@id", TestJob.SystemKeywordID)))
            ' A new keyword gets a default name; in this job it is "New clause item 1".
            Assert.Equal("New clause item 1", job.Scalar("SELECT KeywordName FROM Keyword WHERE KeywordID = @id", "@id", added.KeywordID))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CreateCAWSWorkSection_UnderSubGroup_SaveAll_IsListedUnderIt()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' The three parts are joined into one notation: "24", "67", "12" gives "24_67_12", as
            ' checked after the save. Parent and classification are set before Add queues the
            ' insert.
            Dim workSection As ClassificationItem = ClassificationItem.CreateCAWSWorkSection(spec, "24", "67", "12", "Blockwork walls")
            workSection.ParentClassificationItemID = TestJob.SubGroupID
            workSection.ClassificationID = spec.GetGroups()(0).ClassificationID
            workSection.Add()
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal("24_67_12", job.Scalar("SELECT Notation FROM ClassificationItem WHERE ClassificationItemID = @id", "@id", workSection.ClassificationItemID))
            Dim reopened As Specification = job.Open()
            Dim subGroup As ClassificationItem = reopened.GetGroups()(0).GetSubGroups(True)(0)
            ' After reopening, the sub-group lists the job's existing work section and then the
            ' new one.
            Assert.Equal({"24_67_09", "24_67_12"}, subGroup.GetWorkSections(True).Select(Function(w) w.Notation).ToArray())
            job.AssertNoProblems()
            spec.Close()
            reopened.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LastSubKeyword_CanBePromoted()
        Using job As New TestJob()
            Dim childID As Guid = Guid.NewGuid()
            ' A child of the clause's keyword (set through ParentKeywordID) at SortOrder 2, its
            ' only and so last sub-keyword; CanMoveKeyword fills its four ByRef flags, and only
            ' promotion is checked.
            job.Scalar("INSERT INTO Keyword (KeywordID, ParentEntityID, ParentKeywordID, KeywordName, KeywordValue, KeywordType, GuidanceID, SortOrder, Excluded) VALUES (@id, @e, @p, 'Colour', '<Txt>Red</Txt>', 2, 'K_Colour', 2, 0)",
                       "@id", childID, "@e", TestJob.ClauseID, "@p", TestJob.ClauseKeywordID)
            Dim spec As Specification = job.Open()
            spec.CacheAccessor.LoadEntityIntoCache(spec.GetEntityByID(TestJob.ClauseID))

            Dim bCanMoveUp, bCanMoveDown, bCanPromote, bCanDemote As Boolean
            spec.GetKeywordByID(childID).CanMoveKeyword(bCanMoveUp, bCanMoveDown, bCanPromote, bCanDemote)

            Assert.True(bCanPromote)
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ClassificationItemInfoText_NamesTheUserWhoLastModifiedItsClause()
        Using job As New TestJob()
            ' The clause is given different creating and last-modifying users, so the test can
            ' show which one the info text names.
            job.Scalar("UPDATE Entity SET CreatedUserID = 'author', LastModifiedUserID = 'editor', LastModifiedDate = @d WHERE EntityID = @id", "@d", New Date(2021, 3, 1), "@id", TestJob.ClauseID)
            Dim spec As Specification = job.Open()
            ' The classification item is read straight from the cache that Open filled.
            Dim clauseItem As ClassificationItem = spec.CacheAccessor.Read(Of ClassificationItem)().Single(Function(c) c.ClassificationItemID = TestJob.ClauseItemID)

            ' The info text ends with a new line followed by the last modifier's id, not the
            ' creator's.
            Assert.EndsWith(Environment.NewLine & "editor", clauseItem.UpdateInfoText)
            spec.Close()
        End Using
    End Sub

End Class

Public Class RetypeTests

    <Fact>
    Public Sub RetypeEntity_ShowsTheTypeKeywordAsIdentifier_AndSavesIt()
        Using job As New TestJob()
            Dim typeKeywordID As Guid = Guid.NewGuid()
            ' A Type keyword inserted with Status01 1 and IsIdentifier 0 loads with Parked status,
            ' as asserted; after RetypeEntity and a save, its row has status 0 and IsIdentifier
            ' set.
            job.Scalar("INSERT INTO Keyword (KeywordID, ParentEntityID, KeywordName, KeywordValue, KeywordType, GuidanceID, SortOrder, Excluded, Status01, IsIdentifier) VALUES (@id, @e, 'Type', '<Txt>A</Txt>', 2, 'U_Tpe', 2, 0, 1, 0)",
                       "@id", typeKeywordID, "@e", TestJob.ClauseID)
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            spec.CacheAccessor.LoadEntityIntoCache(clause)
            Assert.Equal(Keyword.KeywordStatuses.Parked, spec.GetKeywordByID(typeKeywordID).KeywordStatus)

            clause.RetypeEntity(New List(Of Guid) From {TestJob.SystemID})
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal(0, job.Scalar("SELECT Status01 FROM Keyword WHERE KeywordID = @id", "@id", typeKeywordID))
            Assert.Equal(True, job.Scalar("SELECT IsIdentifier FROM Keyword WHERE KeywordID = @id", "@id", typeKeywordID))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TypeKeywordOfAClause_ShowsOnlyThatClausesSuffix()
        Using job As New TestJob()
            ' The same Type keyword with Status01 0 makes the clause show a suffix; the system,
            ' which has no such keyword in this test, does not.
            job.Scalar("INSERT INTO Keyword (KeywordID, ParentEntityID, KeywordName, KeywordValue, KeywordType, GuidanceID, SortOrder, Excluded, Status01, IsIdentifier) VALUES (@id, @e, 'Type', '<Txt>A</Txt>', 2, 'U_Tpe', 2, 0, 0, 0)",
                       "@id", Guid.NewGuid(), "@e", TestJob.ClauseID)
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            spec.CacheAccessor.LoadEntityIntoCache(clause)

            Assert.True(clause.ShowSuffix)
            Assert.False(spec.GetEntityByID(TestJob.SystemID).ShowSuffix)
            spec.Close()
        End Using
    End Sub

End Class
