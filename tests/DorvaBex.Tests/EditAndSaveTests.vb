Imports DorvaBex
Imports Xunit

''' <summary>
''' Edits on Specification objects only queue work in SaveListManager; each test reads the job file
''' back with plain SQL through job.Scalar to prove what was written.
''' </summary>
Public Class EditAndSaveTests

    <Fact>
    Public Sub EditEntityTitle_SaveAll_WritesNewTitle()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            clause.Title = "Fair-faced brickwork"
            ' Update queues the change, as HasSaveItems turning True before any save shows; a
            ' successful SaveAll empties the queue again.
            clause.Update()
            Assert.True(spec.SaveListManager.HasSaveItems())

            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.False(spec.SaveListManager.HasSaveItems())
            Assert.Equal("Fair-faced brickwork", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @id", "@id", TestJob.ClauseID))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub EditRefusedByTheJobFile_SaveAll_LogsTheFailure()
        Using job As New TestJob()
            ' The new title below is the one the system row already has, so this unique index
            ' makes SQLite refuse the update at save time.
            job.Scalar("CREATE UNIQUE INDEX EntityTitle ON Entity (Title)")
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            clause.Title = "Masonry wall system"
            clause.Update()

            ' SaveAll does not throw on the refused write: the row keeps its old title and the
            ' failure shows only in LoggedProblems.
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal("Facing brickwork", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @id", "@id", TestJob.ClauseID))
            Assert.Contains(job.LoggedProblems, Function(p) p.Contains("UNIQUE constraint failed"))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CreateEntityAndKeyword_SaveAll_InsertsRows()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' A new entity is given a classification item before Add queues its insert; the
            ' keyword takes the clause's EntityID as parent, so its row points at the new entity.
            Dim clause As GenericEntity = GenericEntity.CreateNewEntity(spec)
            clause.Title = "Copings"
            clause.PrimaryClassificationItemID = TestJob.ClauseItemID
            clause.Add()
            Dim keyword As Keyword = Keyword.CreateKeyword(spec)
            keyword.ParentEntityID = clause.EntityID
            keyword.KeywordName = "Material"
            keyword.KeywordValue = "<Txt>Precast concrete</Txt>"
            keyword.Add()

            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal("Copings", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @id", "@id", clause.EntityID))
            Assert.Equal("Material", job.Scalar("SELECT KeywordName FROM Keyword WHERE ParentEntityID = @id", "@id", clause.EntityID))
            ' IsPersisted is checked after SaveAll has written the row.
            Assert.True(clause.IsPersisted)
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CreateSystem_SaveAll_InsertsRow()
        Using job As New TestJob()
            Dim workSectionID As Guid = Guid.NewGuid()
            ' INSERT ... SELECT copies the ClassificationID from each Classification row, so the
            ' new work section joins the job's classification under the sub-group; the system
            ' needs such an item to sit under.
            job.Scalar("INSERT INTO ClassificationItem (ClassificationItemID, ParentID, Notation, Title, Type, ClassificationID, Excluded) SELECT @id, @p, '24_67_12', 'Blockwork walls', 3, ClassificationID, 0 FROM Classification",
                       "@id", workSectionID, "@p", TestJob.SubGroupID)
            Dim spec As Specification = job.Open()
            Dim objSystem As SystemEntity = SystemEntity.CreateNewEntity(spec)
            objSystem.Title = "Blockwork wall system"
            objSystem.PrimaryClassificationItemID = workSectionID
            objSystem.Add()

            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal("Blockwork wall system", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @id", "@id", objSystem.EntityID))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RemoveSystem_SaveStructure_ExcludesSystemItsKeywordAndLink_SoReopenedJobLeavesItOut()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim objSystem As SystemEntity = CType(spec.GetEntityByID(TestJob.SystemID), SystemEntity)
            ' The system is loaded into the cache first, so its keywords and links are there for
            ' Remove to exclude too.
            spec.CacheAccessor.LoadEntityIntoCache(CType(objSystem, Entity))

            ' WorkerReportsProgress is set because BackgroundWorker.ReportProgress throws when it
            ' is False. A structural removal saved by SaveStructure sets Excluded flags rather
            ' than deleting rows.
            objSystem.Remove(New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}, isStructural:=True)
            spec.SaveListManager.SaveStructure()
            ' The specification is closed before reading the file back and opening it again.
            spec.Close()

            Assert.Equal(True, job.Scalar("SELECT Excluded FROM Entity WHERE EntityID = @id", "@id", TestJob.SystemID))
            Assert.Equal(True, job.Scalar("SELECT Excluded FROM Keyword WHERE KeywordID = @id", "@id", TestJob.SystemKeywordID))
            ' With no WHERE, Scalar reads the first link row, so this holds only while that row is
            ' the system's keyword link.
            Assert.Equal(True, job.Scalar("SELECT Excluded FROM LinkKeywordToEntity"))
            Dim reopened As Specification = job.Open()
            ' Excluded rows are left out when the job is opened, so the removed system is not
            ' found.
            Assert.Null(reopened.GetEntityByID(TestJob.SystemID))
            job.AssertNoProblems()
            reopened.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DiscardAll_DropsQueuedCreation()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As GenericEntity = GenericEntity.CreateNewEntity(spec)
            clause.Title = "Discarded"
            clause.PrimaryClassificationItemID = TestJob.ClauseItemID
            clause.Add()
            ' The queued entity is already visible through GetEntityByID, so DiscardAll has to
            ' drop it from the cache as well as from the queue.
            Assert.NotNull(spec.GetEntityByID(clause.EntityID))

            spec.SaveListManager.DiscardAll()
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.False(spec.SaveListManager.HasSaveItems())
            Assert.Null(spec.GetEntityByID(clause.EntityID))
            ' Assert.Equal compares types too, so 0L matches the 64-bit count that COUNT(*) comes
            ' back as.
            Assert.Equal(0L, job.Scalar("SELECT COUNT(*) FROM Entity WHERE EntityID = @id", "@id", clause.EntityID))
            spec.Close()
        End Using
    End Sub

End Class

Public Class SaveEditorTests

    <Fact>
    Public Sub SaveEditor_WritesOnlyThatEditorsChanges()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            clause.Title = "Facing brickwork to plinth"
            ' The Guid list names the editors a change belongs to: the clause edit goes to the
            ' system's editor, the system's own rename to an unrelated one.
            clause.Update(New List(Of Guid) From {TestJob.SystemID})
            Dim system As Entity = spec.GetEntityByID(TestJob.SystemID)
            system.Title = "Cavity wall system"
            system.Update(New List(Of Guid) From {Guid.NewGuid()})

            ' Only changes tagged with SystemID are written: the clause title reaches the file,
            ' the system's rename does not, and that leftover change keeps HasSaveItems True.
            spec.SaveListManager.SaveEditor(New CacheListener(), TestJob.SystemID, "Masonry wall system")

            Assert.Equal("Facing brickwork to plinth", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @id", "@id", TestJob.ClauseID))
            Assert.Equal("Masonry wall system", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @id", "@id", TestJob.SystemID))
            Assert.True(spec.SaveListManager.HasSaveItems())
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RemoveKeywordWithChildren_SaveAll_ExcludesIt()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' The clause is loaded into the cache before its keyword is looked up with
            ' GetKeywordByID.
            spec.CacheAccessor.LoadEntityIntoCache(spec.GetEntityByID(TestJob.ClauseID))
            Dim mortar As Keyword = spec.GetKeywordByID(TestJob.ClauseKeywordID)

            ' The keyword is removed and then saved; the row stays in the file with Excluded set
            ' to True.
            mortar.RemoveWithChildren(New List(Of Guid) From {TestJob.SystemID}, False)
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal(True, job.Scalar("SELECT Excluded FROM Keyword WHERE KeywordID = @id", "@id", TestJob.ClauseKeywordID))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

End Class

Public Class SaveListRuleTests

    <Fact>
    Public Sub CreatedThenRemovedBeforeSaving_WritesNothing()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As GenericEntity = GenericEntity.CreateNewEntity(spec)
            clause.Title = "Temporary"
            clause.PrimaryClassificationItemID = TestJob.ClauseItemID
            clause.Add()
            ' The entity was created and never saved, so removing it cancels the queued insert:
            ' the queue is empty and the file never gets the row.
            clause.Remove(New List(Of Guid), False, True, True)

            Assert.False(spec.SaveListManager.HasSaveItems())
            spec.SaveListManager.SaveAll(New CacheListener())
            Assert.Equal(0L, job.Scalar("SELECT COUNT(*) FROM Entity WHERE EntityID = @id", "@id", clause.EntityID))
            spec.Close()
        End Using
    End Sub

End Class

Public Class BackgroundSaveTests

    <Fact>
    Public Sub SaveAllAsync_OnTheHostsBackgroundWorker_SavesAndReportsSuccess()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            clause.Title = "Engineering brickwork"
            clause.Update()

            Dim listener As New CacheListener()
            Dim done As New Threading.ManualResetEventSlim()
            Dim result As Object = Nothing
            ' SaveAllAsync runs as the DoWork handler, RunWorkerAsync hands it the listener as its
            ' argument, and its TransactionState comes back through RunWorkerCompleted's e.Result.
            AddHandler listener.Worker.DoWork, AddressOf spec.SaveListManager.SaveAllAsync
            AddHandler listener.Worker.RunWorkerCompleted, Sub(s, e)
                                                               result = e.Result
                                                               done.Set()
                                                           End Sub
            listener.Worker.RunWorkerAsync(listener)
            ' The wait is capped at 60 seconds, so a stalled save fails the test instead of
            ' hanging it.
            Assert.True(done.Wait(TimeSpan.FromSeconds(60)))

            Assert.Equal(SaveListManager.TransactionState.Success, result)
            Assert.Equal("Engineering brickwork", job.Scalar("SELECT Title FROM Entity WHERE EntityID = @id", "@id", TestJob.ClauseID))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SaveAll_CancelledByTheUser_KeepsTheChangeQueued_SoALaterSaveWritesIt()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            spec.CacheAccessor.LoadEntityIntoCache(spec.GetEntityByID(TestJob.ClauseID))
            Dim mortar As Keyword = spec.GetKeywordByID(TestJob.ClauseKeywordID)
            mortar.KeywordValue = "<Txt>Designation M4</Txt>"
            mortar.Update()

            Dim listener As New CacheListener()
            ' Cancelling before SaveAll leaves CancellationPending set from the start, so the save
            ' stops without writing: the file keeps its old value and the change stays queued.
            listener.Worker.CancelAsync()
            spec.SaveListManager.SaveAll(listener)

            Assert.Equal("", job.Scalar("SELECT KeywordValue FROM Keyword WHERE KeywordID = @id", "@id", TestJob.ClauseKeywordID))
            Assert.True(spec.SaveListManager.HasSaveItems())
            ' A later save with a new, uncancelled listener writes the queued value.
            spec.SaveListManager.SaveAll(New CacheListener())
            Assert.Equal("<Txt>Designation M4</Txt>", job.Scalar("SELECT KeywordValue FROM Keyword WHERE KeywordID = @id", "@id", TestJob.ClauseKeywordID))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

End Class
