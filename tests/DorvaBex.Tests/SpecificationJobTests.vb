Imports System.IO
Imports DorvaBex
Imports Xunit

''' <summary>
''' The tests open the seeded job and check search, lookups, backup and a job title save against the
''' known seed values.
''' </summary>
Public Class SpecificationJobTests

    <Fact>
    Public Sub Search_FindsKeywordByValueAndByClauseTitle()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' Search is checked after the system, with its linked clause, has been loaded into the
            ' cache.
            spec.CacheAccessor.LoadEntityIntoCache(spec.GetEntityByID(TestJob.SystemID))

            ' "LOADBEARING" matches the system keyword's "Loadbearing" despite the case, and only
            ' that keyword is returned.
            Assert.Equal({TestJob.SystemKeywordID}, spec.GetSpecObjectsBasedOnStringSearch("LOADBEARING").Select(Function(k) k.KeywordID).ToArray())
            ' "brickwork" occurs only in the clause title "Facing brickwork", not in any keyword
            ' value, yet the clause's keyword is returned. A title match therefore yields that
            ' entity's keywords.
            Assert.Contains(spec.GetSpecObjectsBasedOnStringSearch("brickwork"), Function(k) k.KeywordID = TestJob.ClauseKeywordID)
            ' No seeded text contains "timber", so the result must be an empty collection, not
            ' Nothing.
            Assert.Empty(spec.GetSpecObjectsBasedOnStringSearch("timber"))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Lookups_ListTheKeywordWithNoValue_AndFindTheSystemByItsWorkSectionNotation()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()

            ' The seed gives only the clause keyword an empty value, so it is the single one
            ' listed.
            Assert.Equal({TestJob.ClauseKeywordID}, spec.GetEmptyKeywordValues().Select(Function(k) k.KeywordID).ToArray())
            ' The system's primary item is the work section with notation "24_67_09", so a lookup
            ' by that notation returns the system.
            Assert.Equal(TestJob.SystemID, spec.GetEntityByCawsNotation("24_67_09").EntityID)
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CreateBackup_CopiesTheJobFile_AndRefusesToOverwrite()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' The backup sits in the job's own temp folder, so Dispose removes it along with the
            ' job file.
            Dim backup As String = Path.Combine(job.Folder, "backup.spex")
            spec.CreateBackup(backup)

            ' The copy is opened and primed as a separate specification. This shows the backup is
            ' a usable job file that still holds the seeded group.
            Dim copy As Specification = New QUAVOVEXSpecMan().OpenSpecification(backup, New UpgradeListener(), Nothing)
            copy.CacheAccessor.PrimeCache(Me, New ComponentModel.DoWorkEventArgs(New CacheListener()))
            Assert.Equal({"24"}, copy.GetGroups().Select(Function(g) g.Notation).ToArray())
            ' A second backup to an existing path must throw IOException rather than overwrite.
            Assert.Throws(Of IOException)(Sub() spec.CreateBackup(backup))
            copy.Close()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub JobTitleChange_SaveAll_WritesTitleAndRaisesChangeTitle()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim raised As String = Nothing
            AddHandler spec.ChangeTitle, Sub(title) raised = title

            Dim details As JobDetails = spec.JobDetails
            details.Title = "Library extension"
            ' Both checks run after SaveAll, so the test does not pin down whether ChangeTitle is
            ' raised at Update or during the save.
            details.Update()
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal("Library extension", raised)
            ' The job details live in the Document row with ID 1, the same row TestJob's
            ' constructor updates.
            Assert.Equal("Library extension", job.Scalar("SELECT Title FROM Document WHERE ID = 1"))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

End Class

''' <summary>
''' This test finds keywords whose inline links point at entities that do not exist.
''' </summary>
Public Class BrokenLinkTests

    <Fact>
    Public Sub GetKeywordsWithBrokenLinks_ReportsOnlyTheLinkToAMissingClause()
        Using job As New TestJob()
            Dim brokenID As Guid = Guid.NewGuid()
            ' Both keyword edits are made before Open so the library loads them. The system
            ' keyword now links the existing clause through an RlEnt id, while the new keyword
            ' links a fresh GUID that no entity has.
            job.Scalar("UPDATE Keyword SET KeywordValue = @v WHERE KeywordID = @id", "@v", "<Txt>See <RlEnt id=""" & TestJob.ClauseID.ToString() & """/></Txt>", "@id", TestJob.SystemKeywordID)
            job.Scalar("INSERT INTO Keyword (KeywordID, ParentEntityID, KeywordName, KeywordValue, KeywordType, SortOrder, Excluded) VALUES (@id, @e, 'Related', @v, 3, 2, 0)",
                       "@id", brokenID, "@e", TestJob.SystemID, "@v", "<Txt>See <RlEnt id=""" & Guid.NewGuid().ToString() & """/></Txt>")
            Dim spec As Specification = job.Open()

            ' Only the keyword whose link target is missing should come back; the one linking the
            ' real clause must be left out.
            Dim broken As List(Of Keyword) = spec.GetKeywordsWithBrokenLinks(New CacheListener())

            Assert.Equal({brokenID}, broken.Select(Function(k) k.KeywordID).ToArray())
            spec.Close()
        End Using
    End Sub

End Class
