Imports DorvaBex
Imports Xunit

Public Class OpenAndBrowseTests

    <Fact>
    Public Sub OpenSpecification_OpensJobMadeFromShippedSchema_AndRefusesAnotherVersion()
        Using job As New TestJob()
            Dim spec As Specification = job.Open(prime:=False)
            Assert.Equal(job.FileName, spec.URL)
            spec.Close()
        End Using

        ' A job made at schema 1.2 is refused: OpenSpecification throws DorvaBexException whose
        ' inner message names the required and actual versions, and the listener's UpgradeRequired
        ' is called once.
        Using oldJob As New TestJob("1.2")
            Dim listener As New UpgradeListener()
            Dim ex = Assert.Throws(Of DorvaBexException)(Function() New QUAVOVEXSpecMan().OpenSpecification(oldJob.FileName, listener, Nothing))
            Assert.Contains("Database is the wrong version for this software", ex.InnerException.Message)
            Assert.Contains("Require: 1.5; Actual: 1.2", ex.InnerException.Message)
            Assert.Equal(1, listener.UpgradeRequiredCalls)
        End Using
    End Sub

    <Fact>
    Public Sub PrimeCache_ThenBrowseGroupsSubGroupsWorkSectionsAndSystems()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' The job holds one item at each level, and each notation extends its parent's with an
            ' underscore: 24, then 24_67, then 24_67_09.
            Dim groups = spec.GetGroups()
            Assert.Equal({"24"}, groups.Select(Function(g) g.Notation).ToArray())
            Dim subGroups = groups(0).GetSubGroups(True)
            Assert.Equal({"24_67"}, subGroups.Select(Function(g) g.Notation).ToArray())
            Dim workSections = subGroups(0).GetWorkSections(True)
            Assert.Equal({"24_67_09"}, workSections.Select(Function(w) w.Notation).ToArray())
            Assert.True(workSections(0).HasSystems())
            Assert.Contains(spec.CacheAccessor.Read(Of Entity)(), Function(e) e.EntityID = TestJob.ClauseID AndAlso e.Title = "Facing brickwork")
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CancelledOpenOfAClause_LeavesLaterReloadsReadingTheJob()
        Using job As New TestJob()
            ' Two revision labels are stored so that the count read after the cancelled load can
            ' be checked.
            For Each reason As String In {"Tender issue", "Construction issue"}
                job.Scalar("INSERT INTO Label (LabelID, Reason) VALUES (@id, @r)", "@id", Guid.NewGuid(), "@r", reason)
            Next
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            Dim listener As New CacheListener()
            ' The worker is cancelled up front. The DoWork form of LoadEntityIntoCache takes the
            ' listener and the entity in an Object array and answers by setting args.Cancel; the
            ' reads after it show the job can still be read.
            listener.Worker.CancelAsync()
            Dim args As New ComponentModel.DoWorkEventArgs(New Object() {listener, clause})
            spec.CacheAccessor.LoadEntityIntoCache(Me, args)
            Assert.True(args.Cancel)

            Assert.Equal(2, spec.GetAllRevisionLabels().Length)
            spec.CacheAccessor.LoadEntityIntoCache(clause)
            Assert.Contains(spec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)(), Function(l) l.EntityID = TestJob.ClauseID)
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ClauseAndSystemOpenedFromJobFileWithoutKeywordLinksTable_LogTheFailedReads()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' The table is dropped after Open, so only the later loads hit it; each of the three
            ' lookups logs its own problem, with its name followed by "() - " and the SQLite
            ' message.
            job.Scalar("DROP TABLE LinkKeywordToEntity")
            spec.CacheAccessor.LoadEntityIntoCache(spec.GetEntityByID(TestJob.ClauseID))
            spec.CacheAccessor.PrimeSystemAndKeywordLinksForEditor(TestJob.SystemID)

            For Each lookup As String In {"GetByChildEntityID", "GetByParentsKeywordIDs", "GetByEntityIds"}
                Assert.Contains(job.LoggedProblems, Function(p) p.Contains(lookup & "() - ") AndAlso p.Contains("no such table: LinkKeywordToEntity"))
            Next
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ClearCacheOfOneClause_KeepsTheOtherClauses()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' ClearCache with one ID removes only that entity, leaving the system as the sole
            ' cached entity.
            spec.CacheAccessor.ClearCache(Of Entity)(TestJob.ClauseID)
            Assert.Equal({TestJob.SystemID}, spec.CacheAccessor.Read(Of Entity)().Select(Function(e) e.EntityID).ToArray())
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub JobFolderGoneAfterOpening_LoadsPassTheErrorToTheWorker()
        Using job As New TestJob()
            Dim spec As Specification = job.Open(prime:=False)
            ' Moving the folder away makes the job's location unreachable; each DoWork-style load
            ' then throws CannotAccessSpecLocationException. PrimeCacheForPublishing takes its
            ' listener inside an Object array, unlike the other two.
            IO.Directory.Move(job.Folder, job.Folder & "-gone")
            Try
                Assert.Throws(Of CannotAccessSpecLocationException)(Sub() spec.CacheAccessor.PrimeCache(Me, New ComponentModel.DoWorkEventArgs(New CacheListener())))
                Assert.Throws(Of CannotAccessSpecLocationException)(Sub() spec.CacheAccessor.LoadOutlineSpecIntoCache(Me, New ComponentModel.DoWorkEventArgs(New CacheListener())))
                Assert.Throws(Of CannotAccessSpecLocationException)(Sub() spec.CacheAccessor.PrimeCacheForPublishing(Me, New ComponentModel.DoWorkEventArgs(New Object() {New CacheListener()})))
            Finally
                ' The folder is moved back in Finally, so Close and the disposal of the job still
                ' find their files.
                IO.Directory.Move(job.Folder & "-gone", job.Folder)
            End Try
            spec.Close()
        End Using
    End Sub

End Class
