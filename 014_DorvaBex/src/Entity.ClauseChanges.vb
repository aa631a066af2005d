Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable, IHasUserGuidance



    Public Sub AcceptClauseChange(ByVal newTitle As String, ByVal newNumber As String, ByVal newClassificationItemID As Guid, ByVal isAdded As Boolean, ByVal typeChanged As Boolean, ByVal isStructural As Boolean, Optional ByVal restructureXML As XElement = Nothing)

        Try
            Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Accepting clause change for """ & Me.EntityID.ToString() & """ from data store " & Me.ParentSpec.URL)

            ' Mark acceptance
            ValidateActionHelper.CurrentActionHelper.MarkAllItemsAsAccepted(isStructural, Nothing)
            ' Read after marking acceptance; the same list is passed to every keyword and to
            ' the entity update.
            Dim parentSystemIDs = ValidateActionHelper.CurrentActionHelper.ParentSystemOrPrelimIDs.ToList

            Dim saveType As SaveListItemType = SaveListItemType.Editor
            If isStructural Then saveType = SaveListItemType.Structural

            Dim validateGuidanceList As New List(Of ValidateGuidance)

            ' Update title
            Dim oldNumber = GuidanceID
            Dim systemReclassified As Boolean = False
            SuppressPropertyChanged = False
            If Not String.IsNullOrEmpty(newTitle) Then
                Title = newTitle
                ' The flag is raised whenever a non-empty title is supplied, even if it equals
                ' the current title.
                If ParentSpec.IsOfficeMasterEditor Then
                    Dim title_vg = ValidateGuidance.CreateNewValidateGuidance(Me.ParentSpec)
                    title_vg.ValidateFlagType = ValidateGuidance.enumValidateFlagType.TitleChanged
                    title_vg.LastModifiedDate = DateTime.Now
                    title_vg.SourceItemID = Me.EntityID
                    title_vg.TechnicalChangeType = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
                    validateGuidanceList.Add(title_vg)
                End If
            End If

            ' Update number and guidanceID
            If Not String.IsNullOrEmpty(newNumber) Then
                ' Numbers starting with "00" never trigger the type change, even when
                ' typeChanged is True.
                If Not newNumber.StartsWith("00") AndAlso typeChanged Then Me.TypeChanged(Me.Type)
                GuidanceID = newNumber

                For Each objKeyword In Me.GetAllKeywords
                    objKeyword.UpdateQUAVOVEXKeywordIDAndGuidanceID(newNumber, parentSystemIDs, saveType)
                Next
            End If

            ' Restructure
            Dim clauseRestructured As Boolean = False
            ' Only the presence of restructureXML matters here; its content is not read.
            If Not restructureXML Is Nothing Then
                clauseRestructured = True
                If ParentSpec.IsOfficeMasterEditor Then
                    Dim renumberedVG As ValidateGuidance = ValidateGuidance.CreateNewValidateGuidance(Me.ParentSpec)
                    renumberedVG.ValidateFlagType = ValidateGuidance.enumValidateFlagType.ClauseRestructured
                    renumberedVG.LastModifiedDate = DateTime.Now()
                    renumberedVG.SourceItemID = Me.EntityID()
                    renumberedVG.TechnicalChangeType = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
                    validateGuidanceList.Add(renumberedVG)
                End If
            End If

            'Update Classification
            If newClassificationItemID <> Guid.Empty Then
                Me.PrimaryClassificationItemID = newClassificationItemID
                If ParentSpec.IsOfficeMasterEditor Then
                    Dim arrOrgNumber = oldNumber.Split("_"c)
                    ' newNumber must not be Nothing when a classification is supplied in an
                    ' office master editor, otherwise Split throws and the whole change is
                    ' reported as a DorvaBexException.
                    Dim arrNewNumber = newNumber.Split("_"c)

                    ' In case the classification of a clause is changed and the Full Number and new Number's first three segments (system, category, parent) don't match,
                    ' then raise the "Classification Changed" technical list item.
                    ' Also display the Number change flag.
                    ' If only the last segment of the number is differ, we should not raise the technical change in technical list view.
                    Dim orgNumber As String = ""
                    Dim newNumb As String = ""
                    ' A number needs at least four segments before its prefix is built; a
                    ' three-segment number leaves the prefix empty and so compares as a
                    ' mismatch against a four-segment one.
                    If arrOrgNumber.Length > 3 Then
                        orgNumber = String.Format("{0}_{1}_{2}", arrOrgNumber(0), arrOrgNumber(1), arrOrgNumber(2))
                    End If
                    If arrNewNumber.Length > 3 Then
                        newNumb = String.Format("{0}_{1}_{2}", arrNewNumber(0), arrNewNumber(1), arrNewNumber(2))
                    End If

                    ' Only the first three underscore segments are compared. "AB_12_34_100" to
                    ' "AB_12_35_100" raises ClassificationChanged, while "AB_12_34_100" to
                    ' "AB_12_34_200" raises NumberChanged. When both numbers have three or
                    ' fewer segments, both prefixes stay empty and NumberChanged is raised.
                    If orgNumber <> newNumb Then
                        Dim classification_vg = ValidateGuidance.CreateNewValidateGuidance(Me.ParentSpec)
                        classification_vg.ValidateFlagType = ValidateGuidance.enumValidateFlagType.ClassificationChanged
                        classification_vg.LastModifiedDate = DateTime.Now
                        classification_vg.SourceItemID = Me.EntityID
                        classification_vg.TechnicalChangeType = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
                        validateGuidanceList.Add(classification_vg)
                    Else
                        Dim oldClassification_vg = ValidateGuidance.CreateNewValidateGuidance(Me.ParentSpec)
                        oldClassification_vg.ValidateFlagType = ValidateGuidance.enumValidateFlagType.NumberChanged
                        oldClassification_vg.LastModifiedDate = DateTime.Now
                        oldClassification_vg.SourceItemID = Me.EntityID
                        oldClassification_vg.TechnicalChangeType = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
                        validateGuidanceList.Add(oldClassification_vg)
                    End If
                End If

                ' Set for any reclassified SystemEntity, in office master editors and
                ' elsewhere alike.
                If TypeOf Me Is SystemEntity Then
                    systemReclassified = True
                End If
            End If

            ' Timestamps are updated even when every argument was empty and nothing else
            ' changed.
            Me.LastModifiedDate = Date.Now()
            Me.LastModifiedUserID = QUAVOVEXSpecMan.LoggedInUser.UserID

            ' Guidance flags are queued only after every change has been evaluated, and always
            ' as Structural, whatever saveType is.
            If ParentSpec.IsOfficeMasterEditor() Then
                For Each validateGuidance_Item In validateGuidanceList
                    validateGuidance_Item.Add(False, Nothing, SaveListItemType.Structural)
                Next
            End If

            ' Update
            Me.Update(parentSystemIDs, saveType)

            ' And notify (need to raise current actionhelper's update notification, otherwise it won't be acted upon on the main thread)
            If Not ValidateActionHelper.CurrentActionHelper.SuppressNotificationToUI Then
                Dim info As New Hashtable
                info.Add("Specification", ParentSpec)
                info.Add("NewTitle", newTitle)
                info.Add("OldNumber", oldNumber)
                info.Add("NewNumber", newNumber)
                info.Add("Added", isAdded)
                info.Add("SystemReclassified", systemReclassified)
                ' The key is present only when a restructure happened, so listeners must test
                ' for the key rather than read False.
                If clauseRestructured Then
                    info.Add("ClauseRestructured", clauseRestructured)
                End If

                NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.AcceptClauseChange", Me, info)
                With ValidateActionHelper.CurrentActionHelper
                    ' Validate.Accepted/Rejected is posted only when the current action
                    ' targets this entity and its database update succeeded.
                    If .ItemID = Me.EntityID And .SuccessfullyUpdatedInDB Then
                        Dim validateActionNotificationType As String = ""
                        If .IsAccept Then
                            validateActionNotificationType = "Validate.Accepted"
                        ElseIf .IsReject Then
                            validateActionNotificationType = "Validate.Rejected"
                        End If
                        NotificationCentre.DefaultCentre.PostNotification(validateActionNotificationType, Me, info)
                    End If
                End With
            End If

        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorExpected, "Accepting clause change for """ & Me.EntityID.ToString & """ from data store " & Me.ParentSpec.URL & ". " & ex.Message)
            ' Wrap the exception in a Specification Data exception if it is not already a DorvaBexException,
            ' to ensure that it can be readily identified and treated as a special case by upstream error handling logic.
            Throw New DorvaBexException("Error Accepting clause change for """ & Me.EntityID.ToString() & """", ex)
        End Try

    End Sub

#Region "Item type classifier by checking the item number"

    Private Shared Function UpdateTypeBasedOnNewNumber(strNumber As String) As Integer
        ' The length comes from the trimmed string but the substring is cut from the untrimmed
        ' one, so trailing spaces shift the three-character window; strings shorter than three
        ' characters throw. For example, "XX_12_34_250" yields "250", which maps to
        ' Performance.
        Dim typeNumber = strNumber.Substring(strNumber.Trim.Length - 3)
        Dim NumberInInt As Int32

        If Int32.TryParse(typeNumber, NumberInInt) Then
            If NumberInInt >= 100 AndAlso NumberInInt <= 199 Then
                Return Entity.enumEntityType.Description
            ElseIf NumberInInt >= 200 AndAlso NumberInInt <= 299 Then
                Return Entity.enumEntityType.Performance
            ElseIf NumberInInt >= 300 AndAlso NumberInInt <= 499 Then
                Return Entity.enumEntityType.Execution
            ElseIf NumberInInt >= 500 AndAlso NumberInInt <= 599 Then
                Return Entity.enumEntityType.Legal
            ElseIf NumberInInt >= 600 AndAlso NumberInInt <= 799 Then
                Return Entity.enumEntityType.AdditionalInformation
            ElseIf NumberInInt >= 800 AndAlso NumberInInt <= 899 Then
                Return Entity.enumEntityType.SuperGuidance
            ElseIf NumberInInt >= 900 AndAlso NumberInInt <= 999 Then
                Return Entity.enumEntityType.Keyword
            End If
        End If
        ' Reached for a non-numeric tail or any value below 100.
        Return -1
    End Function

#End Region

    Public Sub RejectClauseRename()
        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Rejecting clause rename for """ & Me.EntityID.ToString() & """ from data store " & Me.ParentSpec.URL)

        ' Mark rejection
        Dim parentSystemIDs = ValidateActionHelper.CurrentActionHelper.ParentSystemOrPrelimIDs.ToList
        ' Rejection is non-structural: no property is changed, but the entity is still queued
        ' as an Editor update and marked dirty so it is saved.
        ValidateActionHelper.CurrentActionHelper.MarkAllItemsAsRejected(False, Nothing)
        Me.ParentSpec.SaveListManager.AddToSaveList(Me, SaveListManager.ActionTypes.Update, parentSystemIDs, SaveListItemType.Editor)
        Me.IsDirty = True

        ' And notify (need to raise current actionhelper's update notification, otherwise it won't be acted upon on the main thread)
        If Not ValidateActionHelper.CurrentActionHelper.SuppressNotificationToUI Then
            Dim info As New Hashtable
            info.Add("Specification", ParentSpec)
            NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.RejectClauseRename", Me, info)
            NotificationCentre.DefaultCentre.PostNotification("Validate.Rejected", Me, info)
        End If
    End Sub

#Region "Adjusted existing method for operational change "
    Public Function IsBasedOnOfficeMaster(Optional ByVal bCheckParentOMTest As Boolean = True) As Boolean

        If bCheckParentOMTest Then
            ' If bCheckParentOMTest is True then we are checking this for user ui guidance for a parent OM clause and we want to suppress the guidance for such in an OMT.
            Return Me.OfficeMasterID.GetValueOrDefault <> Guid.Empty AndAlso Not ParentSpec.IsOfficeMasterEditor
        Else
            ' If bCheckParentOMTest is False then we are checking this for clause header display and we want to display the office master for all office master linked clauses and in OM templates.
            Return Me.OfficeMasterID.GetValueOrDefault <> Guid.Empty
        End If
    End Function
#End Region

    Public Function HasOutstandingRenumberValidateAction() As Boolean
        Dim pollingIDOfActiveValidateOperation As String = ParentSpec.GetIncompleteValidatePollingIDOrEmpty.ToString()
        ' Only renumber actions of the currently incomplete validate operation that target
        ' this entity count.
        If ParentSpec.CacheAccessor.Read(Of ValidateAction).Where(Function(va) va.PollingID = pollingIDOfActiveValidateOperation AndAlso va.ItemID = Me.EntityID AndAlso va.IsReNumber).Any Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "Implementation of IHasUserGuidance.UpdateInfoText"

    ''' <summary>
    ''' The "/" in the format is the current culture's date separator, so output is not always
    ''' slash-separated. There is no text without a date, and the second line is omitted when no
    ''' user ID is recorded.
    ''' </summary>
    Public ReadOnly Property UpdateInfoText() As String Implements IHasUserGuidance.UpdateInfoText
        Get
            ' update info text format:
            ' [date][newline][username]
            Dim strInfoText As String = String.Empty
            ' Check if the date exists
            If Me.LastModifiedDate.HasValue Then
                If Not String.IsNullOrEmpty(Me.LastModifiedUserID) Then
                    ' Update the text format
                    strInfoText = Me.LastModifiedDate.GetValueOrDefault.ToString("dd/MM/yyyy") & Environment.NewLine & Me.LastModifiedUserID
                Else
                    strInfoText = Me.LastModifiedDate.GetValueOrDefault.ToString("dd/MM/yyyy")
                End If
            End If
            Return strInfoText
        End Get
    End Property

#End Region

    Public Function GetValidateGuidanceForOfficeMasters() As List(Of ValidateGuidance)
        Try
            ' Get items' own validate guidance
            Dim guidanceList As New List(Of ValidateGuidance)
            ' Own guidance comes first, then each keyword's, gathered recursively; duplicates
            ' are not removed.
            guidanceList.AddRange(ParentSpec.GetValidateGuidanceByItemID(Me.EntityID))
            ' Get items' keywords' validate guidance
            For Each objKeyword In Me.GetAllKeywords()
                guidanceList.AddRange(objKeyword.GetValidateGuidanceForOfficeMasters())
            Next
            Return guidanceList
        Catch ex As Exception
            Throw
        End Try
    End Function


    Public Shared Function GetAllDescendants(objParentEntities As List(Of Entity)) As List(Of Entity)
        Dim objOperableEntities As New List(Of Entity)

        For Each objParentEntity In objParentEntities
            ' SystemOutline parents contribute no descendants at all.
            If objParentEntity.Type = enumEntityType.SystemOutline Then
                Continue For
            End If
            For Each objEntity In Entity.GetAllDescendants(objParentEntity)
                ' De-duplicates across parents in first-seen order; Contains is linear, so
                ' cost grows quadratically with the result size.
                If Not objOperableEntities.Contains(objEntity) Then
                    objOperableEntities.Add(objEntity)
                End If
            Next
        Next
        Return objOperableEntities
    End Function

    Public Shared Function GetAllDescendants(objParentEntity As Entity) As List(Of Entity)
        Dim objDescendants As New List(Of Entity)
        ' The visited map is fresh per call, so a shared descendant is spidered only once
        ' within one parent; cross-parent duplicates are removed by the list overload.
        Dim objVisitedEntities As New Dictionary(Of Guid, Entity)
        objParentEntity.SpiderEntity(objParentEntity, objDescendants, objVisitedEntities, 0, 0, True)
        Return objDescendants
    End Function

    ''' <summary>
    ''' restores an safely removed entity and ensures that the link for all of his deps to systems are recreated 
    ''' </summary>
    Public Shared Sub SyncLinkEntityToParentSystem(objSpec As Specification, entitiesToSync As List(Of Entity), Optional parentSystemIds As List(Of Guid) = Nothing, Optional isStructural As Boolean = False, Optional updateProgress As System.Action(Of Entity) = Nothing)
        Try
            ' Prime object cache
            objSpec.CacheAccessor.PrimeEntityParentSystemAndEntityParentKeywordLinks()

            ' First fetch the parent systems ...
            Dim entityParentSystemLinkDictionary As New Dictionary(Of Guid, List(Of Guid))

            Dim saveType As SaveListItemType = If(isStructural, SaveListItemType.Structural, SaveListItemType.Editor)

            For Each objEntToSync In entitiesToSync
                Dim iParentSystemIDs = objEntToSync.GetParentSystemIDsSpidered.ToList
                ' If an entity appears more than once in the input, the last occurrence's
                ' parent IDs win, and each ID is processed only once.
                If entityParentSystemLinkDictionary.ContainsKey(objEntToSync.EntityID) Then
                    entityParentSystemLinkDictionary(objEntToSync.EntityID) = iParentSystemIDs
                Else
                    entityParentSystemLinkDictionary.Add(objEntToSync.EntityID, iParentSystemIDs)
                End If

            Next

            ' ... and then run through again to establish which pair-wise relations need to be actualised
            ' - add all active ones
            ' - remove inactive ones
            For Each entuid In entityParentSystemLinkDictionary.Keys
                If updateProgress IsNot Nothing Then
                    ' Called once per distinct entity ID, not once per input element; the
                    ' lookup always succeeds because the keys come from entitiesToSync.
                    updateProgress(entitiesToSync.FirstOrDefault(Function(e) e.EntityID = entuid))
                End If

                Dim parentSystemGuidList As List(Of Guid) = entityParentSystemLinkDictionary(entuid)
                Dim links As List(Of EntityParentSystemLinkInfo) = (From l In objSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)() Where l.EntityID = entuid Select l).ToList
                For Each exlink In links
                    If parentSystemGuidList.Contains(exlink.SystemID) Then
                        ' There is an active link between parent and current entity.
                        If exlink.IsExcluded Then
                            exlink.IsExcluded = False
                            exlink.Update(parentSystemIds, saveType)
                        End If
                        ' Remove from the list here so that we don't try and
                        ' reinstate this link again later
                        parentSystemGuidList.Remove(exlink.SystemID)
                    Else
                        ' There is now no relationship between the entity in question and the current parentSystem,
                        Dim objEnt As Entity = exlink.EntityLink
                        ' A link that no longer matches a parent system is removed when
                        ' bIsPersisted is True or the link is not excluded; an excluded link
                        ' with bIsPersisted False is left untouched.
                        Dim bIsPersisted As Boolean = Not exlink.IsPersisted
                        If bIsPersisted OrElse Not exlink.IsExcluded Then
                            exlink.Remove(parentSystemIds, isStructural, False, bIsPersisted)
                        End If
                    End If
                Next

                ' Now check and handle the additional item parents added to the parent systems.
                For Each parentsystemid In parentSystemGuidList
                    Dim objLink As New EntityParentSystemLinkInfo
                    ' Establish item parent level info ...
                    objLink.EntityID = entuid
                    objLink.SystemID = parentsystemid
                    objLink.IsExcluded = False
                    objLink.ParentSpec = objSpec
                    ' ... and add to save-list including any specified parent system id's.
                    If parentSystemIds IsNot Nothing Then
                        objLink.Add(False, parentSystemIds, saveType)
                    Else
                        objLink.Add(False, parentSystemGuidList, saveType)
                    End If
                Next
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Friend Sub InitRemoveSystemProgress()
        ' These fields are Shared, so this reset affects progress tracking for every Entity
        ' instance.
        _removeEntitySpideredProgressIndex = 0
        _entitiesReported = New List(Of String)
    End Sub

End Class
