Imports DorvaBex
Imports Xunit

''' <summary>
''' Each test builds a fresh seeded job file through TestJob and changes objects through the
''' library. It saves with SaveListManager.SaveAll, then reads the rows straight from the file with
''' job.Scalar, so a pass shows the change reached disk and not only the in-memory cache.
''' </summary>
Public Class ProjectInfoTests

    <Fact>
    Public Sub CreateSpace_SaveAll_WritesRowAndListsItInTheSpacesView()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim space As Space = Space.CreateSpace(spec)
            space.Title = "Plant room"
            space.Add()
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal("Plant room", job.Scalar("SELECT Title FROM Space WHERE SpaceID = @id", "@id", space.SpaceID))
            ' The view model's XML is checked in the same session as the save, so the new title
            ' must be visible there without reopening the job.
            Assert.Contains("Plant room", spec.SpacesViewModel().GetXML(False).ToString())
            ' AssertNoProblems fails if the library wrote any error, warning or exception line to
            ' the trace while this job was open. This catches faults the library records instead
            ' of throwing.
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CreateDrawingAndLabel_SaveAll_WritesRows()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim drawing As DrawingAndDocument = DrawingAndDocument.CreateDrawingAndDocument(spec)
            drawing.Reference = "A-101"
            drawing.Title = "Ground floor plan"
            drawing.Add()
            Dim label As Label = Label.CreateLabel(spec)
            label.Reason = "Tender issue"
            label.Add()
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal("A-101", job.Scalar("SELECT Reference FROM DrawingAndDocument WHERE DocumentID = @id", "@id", drawing.DocumentID))
            Assert.Equal("Tender issue", job.Scalar("SELECT Reason FROM Label WHERE LabelID = @id", "@id", label.LabelID))
            ' The keyword link row is inserted straight into the file, past the library, so the
            ' cache cannot know of it until PrimeDrawingAndDocumentLinks reads again. The seed
            ' adds no such links, so Assert.Single expects exactly this one.
            job.Scalar("INSERT INTO LinkKeywordToDrawingAndDocument (KeywordID, DocumentID) VALUES (@k, @d)", "@k", TestJob.ClauseKeywordID, "@d", drawing.DocumentID)
            spec.CacheAccessor.PrimeDrawingAndDocumentLinks()
            Assert.Single(spec.CacheAccessor.Read(Of DrawingAndDocumentLinkInfo)())
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DocumentsReport_FromJobFileWithoutDrawingTables_LogsTheFailedReads()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' The tables are dropped after Open has already primed the cache, so only the later
            ' PrimeCacheForDocumentsReport read meets the missing tables. The test expects logged
            ' failures, not an exception, so it checks LoggedProblems instead of calling
            ' AssertNoProblems.
            job.Scalar("DROP TABLE LinkKeywordToDrawingAndDocument")
            job.Scalar("DROP TABLE DrawingAndDocument")
            spec.CacheAccessor.PrimeCacheForDocumentsReport()

            ' Each message is matched by its repository method prefix plus SQLite's "no such
            ' table" text. Both reads must fail and log on their own; a missing entry means that
            ' repository stopped logging or threw.
            Assert.Contains(job.LoggedProblems, Function(p) p.Contains("DrawingAndDocumentRepository.GetAll() - ") AndAlso p.Contains("no such table: DrawingAndDocument"))
            Assert.Contains(job.LoggedProblems, Function(p) p.Contains("DrawingAndDocumentLinkInfoRepository.GetAll() - ") AndAlso p.Contains("no such table: LinkKeywordToDrawingAndDocument"))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Schedule_LinkClause_SaveAll_WritesLinkAndBuildsScheduleXml()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            ' The clause is put in the cache before it is linked, and the later ScheduleXML check
            ' expects to find it under Entities.
            spec.CacheAccessor.LoadEntityIntoCache(clause)
            ' The schedule type is the enum's zero value, given as a cast from 0.
            Dim schedule As Schedule = Schedule.CreateSchedule(spec, CType(0, Schedule.ScheduleTypes))
            schedule.Title = "Brick schedule"
            schedule.Add()
            ' The ID list holds only this schedule's own ID, so the clause is linked to exactly
            ' one schedule.
            schedule.LinkWithEntities(clause, New List(Of Guid) From {schedule.ScheduleID}, SaveListItemType.Editor)
            spec.SaveListManager.SaveAll(New CacheListener())

            ' SQLite returns COUNT(*) as a 64-bit integer, hence 1L. An Integer 1 would not be
            ' equal to a boxed Long in Assert.Equal.
            Assert.Equal(1L, job.Scalar("SELECT COUNT(*) FROM LinkEntityToSchedule WHERE ScheduleID = @s AND EntityID = @e", "@s", schedule.ScheduleID, "@e", TestJob.ClauseID))
            Dim xml As XDocument = schedule.ScheduleXML
            Assert.Equal("Brick schedule", xml.Root.Element("Header").Element("Title").Value)
            ' The linked clause appears as an EntitySuffix element whose id attribute is the
            ' clause GUID in its default string form.
            Assert.Contains(xml.Root.Element("Entities").Elements("EntitySuffix"), Function(e) e.Attribute("id").Value = TestJob.ClauseID.ToString())
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ScheduledClause_LinkedToASecondSchedule_SaveAll_WritesBothLinks()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            spec.CacheAccessor.LoadEntityIntoCache(clause)
            Dim schedules As New List(Of Schedule)
            ' Both schedules link the same clause before one SaveAll. This shows a second link for
            ' one entity is written beside the first, not in its place.
            For Each title As String In {"Brick schedule", "Mortar schedule"}
                Dim objSchedule As Schedule = Schedule.CreateSchedule(spec, CType(0, Schedule.ScheduleTypes))
                objSchedule.Title = title
                objSchedule.Add()
                objSchedule.LinkWithEntities(clause, New List(Of Guid) From {objSchedule.ScheduleID}, SaveListItemType.Editor)
                schedules.Add(objSchedule)
            Next
            spec.SaveListManager.SaveAll(New CacheListener())

            ' Each schedule must have exactly one row for the clause, which also rules out a
            ' duplicated link under one schedule.
            For Each objSchedule As Schedule In schedules
                Assert.Equal(1L, job.Scalar("SELECT COUNT(*) FROM LinkEntityToSchedule WHERE ScheduleID = @s AND EntityID = @e", "@s", objSchedule.ScheduleID, "@e", TestJob.ClauseID))
            Next
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

End Class
