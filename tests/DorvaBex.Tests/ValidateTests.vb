Imports DorvaBex
Imports Xunit

''' <summary>
''' The tests add validate guidance and actions through the specification and check polling flags,
''' action status saves, the summary report and the stored validate options.
''' </summary>
Public Class ValidateTests

    ''' <summary>
    ''' Guidance from a finished poll that changes the clause technically, with its outstanding action.
    ''' </summary>
    Private Shared Function AddOutstandingChange(ByVal spec As Specification) As ValidateAction
        ' The guidance names the clause as its source item and is flagged as a keyword update with
        ' a technical change.
        Dim guidance As ValidateGuidance = ValidateGuidance.CreateNewValidateGuidance(spec)
        guidance.SourceItemID = TestJob.ClauseID
        guidance.Title = "Mortar designation changed"
        guidance.ValidateFlagType = ValidateUtil.ActionType.BY_ENTITIES_KEYWORD_UPDATE
        guidance.TechnicalChangeType = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
        guidance.ValidatePollingID = Guid.NewGuid()
        guidance.LastModifiedDate = Date.Now
        ' The guidance is added to the specification before CreateNewValidateAction builds the
        ' action from it.
        spec.AddValidateGuidance(New List(Of ValidateGuidance) From {guidance})

        Dim action As ValidateAction = ValidateAction.CreateNewValidateAction(spec, guidance)
        action.ItemID = TestJob.ClauseID
        action.ActionStatus = ValidateAction.ValidateActionStatus.Pending
        ' The action is Pending, on the clause, and tied to the clause's parent system, which is
        ' what later tests find as outstanding.
        action.ParentSystemOrPrelimID = TestJob.SystemID
        action.Add()
        Return action
    End Function

    <Fact>
    Public Sub PollingFlags_StartedThenComplete_AreSaved()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim polls As Dictionary(Of Guid, String) = spec.SetValidatePollingFlagStarted("tester", "SRV")
            Assert.Contains(spec.GetIncompleteValidatePollingIDOrEmpty(), polls.Keys)

            spec.SetValidatePollingFlagComplete(polls, Date.Now, Date.Now)
            ' Once every poll in the dictionary is marked complete, no incomplete poll remains and
            ' Guid.Empty is returned.
            Assert.Equal(Guid.Empty, spec.GetIncompleteValidatePollingIDOrEmpty())
            ' SaveStructure, not SaveAll, is what writes the polling rows checked below.
            spec.SaveListManager.SaveStructure()

            Assert.Equal(2L, job.Scalar("SELECT COUNT(*) FROM ValidatePolling WHERE Complete = 1"))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub OutstandingAction_Accepted_IsNoLongerOutstandingAndSavedAccepted()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim action As ValidateAction = AddOutstandingChange(spec)
            ' Exactly one outstanding action must exist, and it must be the one just added.
            Assert.Equal({action.ValidateActionID}, spec.GetOutstandingValidateActions().Select(Function(a) a.ValidateActionID).ToArray())

            Dim helper As ValidateActionHelper = ValidateActionHelper.CurrentActionHelper()
            ' The helper is reached through a shared accessor, so Init points it at this
            ' specification, the clause and its system before marking. Reset follows the marking.
            helper.Init(spec, TestJob.ClauseID, {TestJob.SystemID}, True, False, False, True)
            helper.MarkAllItemsAsAccepted(False)
            helper.Reset()

            ' The accepted status is already visible before any save.
            Assert.Empty(spec.GetOutstandingValidateActions())
            spec.SaveListManager.SaveAll(New CacheListener())
            Assert.Equal(CInt(ValidateAction.ValidateActionStatus.Accepted), job.Scalar("SELECT ActionStatus FROM ValidateAction WHERE ValidateActionID = @id", "@id", action.ValidateActionID))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub OutstandingActions_OfChosenItems_LeaveOutTheOthers()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim action As ValidateAction = AddOutstandingChange(spec)
            ' SourceType is set on the cached guidance object, and the filters below are checked
            ' with that value.
            spec.CacheAccessor.Read(Of ValidateGuidance)().Single().SourceType = 1
            ' Filtering by the system returns the action, while filtering by the work section
            ' alone returns none.
            Assert.Equal({action.ValidateActionID}, spec.GetOutstandingValidateActions(New Dictionary(Of Guid, Boolean) From {{TestJob.SystemID, False}}).Select(Function(a) a.ValidateActionID).ToArray())
            Assert.Empty(spec.GetOutstandingValidateActions(New Dictionary(Of Guid, Boolean) From {{TestJob.WorkSectionID, False}}))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub OutstandingAction_Rejected_IsSavedRejected()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim action As ValidateAction = AddOutstandingChange(spec)

            Dim helper As ValidateActionHelper = ValidateActionHelper.CurrentActionHelper()
            helper.Init(spec, TestJob.ClauseID, {TestJob.SystemID}, False, True, False, True)
            helper.MarkAllItemsAsRejected(False)
            helper.Reset()
            spec.SaveListManager.SaveAll(New CacheListener())

            Assert.Equal(CInt(ValidateAction.ValidateActionStatus.Rejected), job.Scalar("SELECT ActionStatus FROM ValidateAction WHERE ValidateActionID = @id", "@id", action.ValidateActionID))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TechnicalChangeSummary_ListsTheChangedClause()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            ' With no outstanding changes the summary is Nothing, not an empty report.
            Assert.Null(ValidateReportGenerator.GetTechnicalChangeSummary(spec, New List(Of ValidateOMGuidanceWrapper), 7))
            AddOutstandingChange(spec)

            Dim report As XElement = ValidateReportGenerator.GetTechnicalChangeSummary(spec, New List(Of ValidateOMGuidanceWrapper), 7)

            Dim clause As XElement = report.Element("TC").Element("Clauses").Elements("Clause").Single()
            Assert.Equal(TestJob.ClauseID.ToString(), clause.Element("GUID").Value)
            ' The value is lowered before comparing, so "True" and "true" both pass.
            Assert.Equal("true", clause.Element("InServiceLevel").Value.ToLower())
            ' The only guidance is a technical change, so the NTC list stays empty.
            Assert.Empty(report.Element("NTC").Element("Clauses").Elements("Clause"))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ValidateOptions_SetTwice_AreReadBackFromTheOptionsTable()
        Using job As New TestJob()
            Dim spec As Specification = job.Open(prime:=False)
            ' Setting the options twice must leave one Options row holding the later value, so the
            ' row is replaced, not added.
            spec.SetValidateOptionsInDb("<Options poll=""daily"" />")
            spec.SetValidateOptionsInDb("<Options poll=""weekly"" />")

            Assert.Equal("<Options poll=""weekly"" />", spec.GetValidateOptionsFromDb())
            Assert.Equal(1L, job.Scalar("SELECT COUNT(*) FROM Options"))
            job.AssertNoProblems()
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ValidateOptions_JobFileWithoutOptionsTable_LogsTheFailedRead()
        Using job As New TestJob()
            job.Scalar("DROP TABLE Options")
            Dim spec As Specification = job.Open(prime:=False)

            ' Without the table, the read gives an empty string rather than throwing, and logs the
            ' SQLite failure.
            Assert.Equal("", spec.GetValidateOptionsFromDb())
            Assert.Contains(job.LoggedProblems, Function(p) p.Contains("no such table: Options"))
            spec.Close()
        End Using
    End Sub

End Class
