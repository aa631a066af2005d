Imports LorviVan.Domain
Imports LorviVan.Repositories
Imports Xunit

''' <summary>Validate polling, guidance and actions.</summary>
Public Class ValidateTests

    <Fact>
    Public Sub PollIsInProgressUntilMarkedComplete()
        Using job As New JobFile
            Dim objPoll = ValidatePolling.CreateValidatePolling(Guid.NewGuid)
            ' The server ID must be the repository's own constant, because the last successful
            ' poll date is looked up by that server.
            objPoll.ServerID = ValidatePollingRepository.QUAVOVEX_SERVER_ID
            objPoll.Complete = False
            objPoll.StartDate = #1/2/2026#
            ' A stored poll that is not complete is what makes an update count as in progress, and
            ' its ID is the one reported as incomplete.
            ValidatePollingRepository.AddValidatePolling(job.Url, objPoll)
            Assert.True(ValidatePollingRepository.IsValidateUpdateInProgress(job.Url))
            Assert.Equal(objPoll.ValidatePollingID, ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(job.Url))

            ' The dictionary maps each poll ID to its server. Of the two dates passed, the first
            ' is the one reported as the last successful poll.
            ValidatePollingRepository.SetValidatePollingFlagComplete(job.Url, New Dictionary(Of Guid, String) From {{objPoll.ValidatePollingID, objPoll.ServerID}}, #3/4/2026#, #5/6/2026#)
            Assert.False(ValidatePollingRepository.IsValidateUpdateInProgress(job.Url))
            Assert.Equal(#3/4/2026#, ValidatePollingRepository.GetLastSuccessfulPollDate(job.Url, ValidatePollingRepository.QUAVOVEX_SERVER_ID))
        End Using
    End Sub

    <Fact>
    Public Sub GuidanceForTheSameItemAndFlagReplacesTheOldOne()
        Using job As New JobFile
            ' Two guidances for the same item and flag type 1, each with a fresh ID, are saved
            ' through the URL overload. Only the later title remains.
            For Each strTitle In {"first", "second"}
                Dim objGuidance = ValidateGuidance.CreateValidateGuidance(Guid.NewGuid)
                objGuidance.SourceItemID = JobFile.ClauseID
                objGuidance.ValidateFlagType = 1
                objGuidance.Title = strTitle
                ValidateGuidanceRepository.AddValidateGuidance(job.Url, objGuidance)
            Next
            Dim lstGuidance = ValidateGuidanceRepository.GetByItemID(job.Url, JobFile.ClauseID)
            Assert.Equal("second", Assert.Single(lstGuidance).Title)
        End Using
    End Sub

    <Fact>
    Public Sub GuidanceStagedForAnAddedItemLeavesItsGuidanceInPlace()
        Using job As New JobFile
            ' Same item, but flag type 10, saved through the context overload with False and a new
            ' context on each pass. Here the first guidance stays and the second is not kept.
            For Each strTitle In {"first", "second"}
                Dim objGuidance = ValidateGuidance.CreateValidateGuidance(Guid.NewGuid)
                objGuidance.SourceItemID = JobFile.ClauseID
                objGuidance.ValidateFlagType = 10
                objGuidance.Title = strTitle
                Using objContext = ConnectionFactory.GetObjectContext(job.Url)
                    ValidateGuidanceRepository.AddValidateGuidance(objContext, objGuidance, False)
                    objContext.SaveChanges()
                End Using
            Next
            Assert.Equal("first", Assert.Single(ValidateGuidanceRepository.GetByItemID(job.Url, JobFile.ClauseID)).Title)
        End Using
    End Sub

    <Fact>
    Public Sub AcceptedActionIsNoLongerOutstanding()
        Using job As New JobFile
            Dim objGuidance = ValidateGuidance.CreateValidateGuidance(Guid.NewGuid)
            objGuidance.SourceItemID = JobFile.ClauseID
            objGuidance.ValidateFlagType = 1
            ' Besides the item and the flag, the guidance carries a polling ID and a modified
            ' date.
            objGuidance.ValidatePollingID = Guid.NewGuid
            objGuidance.LastModifiedDate = #1/2/2026#
            ValidateGuidanceRepository.AddValidateGuidance(job.Url, objGuidance)
            Dim objAction = ValidateAction.CreateValidateAction(Guid.NewGuid)
            objAction.ItemID = JobFile.ClauseID
            objAction.ValidateGuidanceID = objGuidance.ValidateGuidanceID
            ' Status 0 and not parked is the outstanding state that acceptance changes to 1.
            objAction.ActionStatus = 0
            objAction.IsParked = False
            ValidateActionRepository.AddValidateAction(job.Url, objAction)

            Using objContext = ConnectionFactory.GetObjectContext(job.Url)
                ' AcceptAction works by item ID and returns True. No SaveChanges follows, yet the
                ' new status is read back by a separate call after the context is disposed.
                Assert.True(ValidateActionRepository.AcceptAction(objContext, JobFile.ClauseID, False, Guid.Empty, True))
            End Using
            Assert.Equal(1, ValidateActionRepository.GetValidateActionByID(job.Url, objAction.ValidateActionID).ActionStatus)
        End Using
    End Sub

    <Fact>
    Public Sub ValidatingAnEntityWithoutAnOfficeMasterIDDatesBothChecks()
        Using job As New JobFile
            Using objContext = ConnectionFactory.GetObjectContext(job.Url)
                ' The date is set through a context and saved explicitly. LastOMValidatedDate is
                ' nullable, so the expected value is wrapped in Date?.
                EntityRepository.UpdateLastValidatedDate(objContext, JobFile.ClauseID, #6/7/2026#)
                objContext.SaveChanges()
            End Using
            Assert.Equal(New Date?(#6/7/2026#), EntityRepository.GetEntityByID(job.Url, JobFile.ClauseID).LastOMValidatedDate)
        End Using
    End Sub

End Class
