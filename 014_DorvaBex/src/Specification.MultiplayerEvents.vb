Partial Public Class Specification

    ''' <summary>
    ''' Raised when the job file has been brought up to date from the server.
    ''' </summary>
    Public Event UpSpecificationToDateEvent(ByVal objSpec As Specification)

    ''' <summary>
    ''' Raised when another user has changed the job file since it was read.
    ''' </summary>
    Public Event NotifyUserOutOfDateSpecificationLock(ByVal objSpec As Specification, ByVal dtModificationDateTime As Date, ByVal strFlagText As String)

    ''' <summary>
    ''' Raised when another user checks items of the job file out or in.
    ''' </summary>
    Public Event UpdateCheckedOutStatusOnUI(ByVal objSpec As Specification)

    ''' <summary>
    ''' A clause's title or suffix changed: its ID joins the clauses whose titles are shown again.
    ''' </summary>
    Friend Sub OnTitleOrSuffixChanged(ByVal objEntity As Entity)
        If Not Me.ClausesToRefresh.Contains(objEntity.EntityID) Then Me.ClausesToRefresh.Add(objEntity.EntityID)
    End Sub

    ''' <summary>
    ''' Reads the check-outs of the cached clauses again, so the UI starts from the state the other
    ''' users have left in the check-out file.
    ''' </summary>
    Private Sub StartMonitorCheckOutFlag()
        Entity.UpdateCheckoutInformation(Me, Me.CacheAccessor.Read(Of Entity)().ToList())
    End Sub

    ''' <summary>
    ''' Registers this user as active in the job's flag file.
    ''' </summary>
    Private Sub StartMonitorAutoNumberSeed()
        Me.MultiplayerManager.CreateFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ActiveUser, True)
    End Sub

    ''' <summary>
    ''' Marks the polls started by SetValidatePollingFlagStarted complete: the vendor's poll with
    ''' dtQUAVOVEXPoll, the others with dtServerPoll.
    ''' </summary>
    Public Sub SetValidatePollingFlagComplete(ByVal dicPollIDs As Dictionary(Of Guid, String), ByVal dtQUAVOVEXPoll As Date, ByVal dtServerPoll As Date)
        For Each objPollID As KeyValuePair(Of Guid, String) In dicPollIDs
            Dim objPoll As ValidatePolling = Me.CacheAccessor.Read(Of ValidatePolling)(QUAVOVEXSpecObject.GetEntityKey(Of ValidatePolling)(objPollID.Key))
            If objPoll Is Nothing Then Continue For
            objPoll.Complete = True
            objPoll.StartDate = If(objPollID.Value = ValidateDownloadHelper.QUAVOVEX_SERVER_ID, dtQUAVOVEXPoll, dtServerPoll)
            objPoll.Update(Nothing, SaveListItemType.Structural)
        Next
    End Sub

End Class
