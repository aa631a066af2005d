Imports QUAVOVEXManagers.MasterDataManager
Imports System.ComponentModel

Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable
    Implements IHasUserGuidance

#Region "Declarations"

#End Region

    Public Overloads Sub Update(ByVal bSuppressNotifications As Boolean, Optional ByVal objEditorIDs As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        MyBase.Update(objEditorIDs, saveQueueItemType)

        'Get the keyword type link to determine if the keyword link is excluded
        'This should be the only time in the udpate that we call GetLatestTypeKeyWord
        Dim objLatestTypeKeyword As Keyword = Me.GetLatestTypeKeyword
        ' Title or suffix edits change the text parent keyword links show, and an Excluded change
        ' on the type keyword alters the block, so either one forces the refresh below.
        Dim blnIsBlockExcluded As Boolean = (Me.Changes.ContainsKey("Title") Or Me.Changes.ContainsKey("Suffix")) Or (objLatestTypeKeyword IsNot Nothing AndAlso objLatestTypeKeyword.Changes.ContainsKey("Excluded"))

        If blnIsBlockExcluded Then
            Dim parentKeywordLinks = GetParentKeywordLinks()
            For Each pklink In parentKeywordLinks
                pklink.LinkTitle = Me.ClauseTitleFull
                pklink.Update(objEditorIDs, saveQueueItemType)
                'This will cause the clause form to refresh the tree view - which is a requirement for outline specification + user entities
                If Not bSuppressNotifications Then
                    Dim hshParams As New Hashtable
                    hshParams.Add("Specification", ParentSpec)
                    hshParams.Add("StatusChanged", False)
                    hshParams.Add("ComponentChanged", False)
                    NotificationCentre.DefaultCentre.PostNotification("KeywordDataMapper.Update", pklink.ParentKeyword, hshParams)
                End If
            Next
        End If

        'Update outstanding validate actions
        Dim lstValidateActions As List(Of ValidateAction)

        ' An action is outstanding until the reviewer approves it or it is rejected. It counts
        ' here when it is on this entity directly or when this entity is a clause evaluator key.
        lstValidateActions = ParentSpec.CacheAccessor.Read(Of ValidateAction).Where(Function(v) (v.ENTITY_ID = Me.EntityID Or v.CLAUSE_EVALUATORS_USED_IN_ENTITY.ContainsKey(Me.EntityID)) AndAlso v.HasReviewerApproved = False AndAlso v.IsReject = False).Select(Function(v) v).ToList
        If lstValidateActions.Any() Then
            Dim blnIsValidateActionParked As Boolean = False
            Dim blnConditionToUpdateValidateAction As Boolean = False
            ' Un-excluding the entity always unparks its actions. Status01 matters only at
            ' Performance stage and Status02 only at Full stage, and in those cases the parked
            ' state follows EntityStatus.Parked. Any other change leaves the actions untouched.
            If Me.Changes.ContainsKey("Excluded") AndAlso Not Me.Excluded Then
                blnIsValidateActionParked = False
                blnConditionToUpdateValidateAction = True
            ElseIf Me.Changes.ContainsKey("Status01") And Me.ParentSpec.Stage = Specification.enumStages.Performance Then
                blnConditionToUpdateValidateAction = True
                If Me.Status = EntityStatus.Parked Then
                    blnIsValidateActionParked = True
                Else
                    blnIsValidateActionParked = False
                End If
            ElseIf Me.Changes.ContainsKey("Status02") And Me.ParentSpec.Stage = Specification.enumStages.Full Then
                blnConditionToUpdateValidateAction = True
                If Me.Status = EntityStatus.Parked Then
                    blnIsValidateActionParked = True
                Else
                    blnIsValidateActionParked = False
                End If
            End If
            If blnConditionToUpdateValidateAction Then
                For Each valAction In lstValidateActions
                    valAction.IsParked = blnIsValidateActionParked
                    valAction.Update(objEditorIDs, saveQueueItemType)
                Next
            End If
        End If

        'Put System updating in here because its the end of updating that spider linking to all the other keywords
        Dim universalKeywords As List(Of Keyword) = Me.GetUniversalKeywords.ToList
        'Update possible linked system dates
        If universalKeywords.Any(Function(k) IsUniversalKeyword(k.KeywordType)) OrElse blnIsBlockExcluded Then
            ' The outline view model is refreshed whenever a universal keyword is present or the
            ' block changed, so linked system dates follow.
            Me.ParentSpec.OutlineSpecViewModel().Update(Nothing, saveQueueItemType)
        End If
        'This needs to be called here
        If Not bSuppressNotifications Then
            Me.RaiseUpdateNotification()
            If Me.ParentSpec.IsOfficeMasterEditor Then
                ValidateActionHelper.CurrentActionHelper().UpdateEntityOMValidateGuidance(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes this item (for syncing purposes)
    ''' </summary>
    Public Sub RemoveEntitySpidered(parentSystemIDs As List(Of Guid), Optional isStructuralSave As Boolean = False, Optional binaryFileFlags As List(Of Tuple(Of Guid, Guid)) = Nothing, _
                                      Optional listener As BackgroundWorker = Nothing, Optional totalEntitiesToRemove As Integer = 0, Optional ByRef index As Decimal = 0, Optional removedIDs As List(Of Guid) = Nothing)

        Dim _isStructuralSave As Boolean = isStructuralSave
        'Remove order by parent front end part - shallowest parent goes first.
        Dim childEntities As List(Of Entity) = Me.GetChildEntities(False).OrderBy(Function(e) e.GetFormatedGuidanceID).Reverse.ToList
        If TypeOf Me Is SystemEntity Then
            'Remove the super system links.
            'It can happen that there is a super system link that has only been added but not saved before we need to remove this entity 
            Me.RemoveSuperSystemLinks(parentSystemIDs, isStructuralSave)
        End If
        For Each clause As Entity In childEntities
            'Rationale for doing something this seemingly arbitrary: Children sync first, and then the parents check to make sure all
            'child keyword links are removed before removing themselves during sync.
            'Removing the keyword link has a "spidering" effect. 
            Dim parentEntities As List(Of Entity) = clause.GetParentEntities().Distinct().ToList
            Dim removableItems As New List(Of Entity)
            For Each pEntity As Entity In parentEntities
                'At this point, if the parent entity is a system outline or is to be removed itself, we can take super system link. Any other keyword link has to be removed before removing the Bclass link
                If pEntity.Type = enumEntityType.SystemOutline Then
                    Dim superSystem As SystemEntity = CType(pEntity, SystemEntity)
                    ' A super system is unlinked only if it is one of parentSystemIDs, and either
                    ' this is a structural save or it no longer holds a child link to this clause.
                    If (_isStructuralSave OrElse superSystem.GetChildEntityLinkCount(clause.EntityID) = 0) AndAlso parentSystemIDs.Contains(superSystem.EntityID) Then
                        removableItems.Add(superSystem)
                    End If
                ElseIf pEntity.UsedByCount = 0 Then
                    ' Any other parent qualifies only when nothing uses it and it is either
                    ' unsaved or has no binary flag for these systems.
                    If pEntity.IsPersisted = False OrElse (pEntity.IsPersisted AndAlso pEntity.GetBinaryFlags(parentSystemIDs, binaryFileFlags) = False) Then
                        removableItems.Add(pEntity)
                    End If
                End If
            Next

            For Each rItem As Entity In removableItems
                'Remove the keyword link in which the current entity has been assigned in itself.
                'e.g. Re-link system of a -> fromkeyword -> system of be
                Dim relevantKeywords As List(Of Keyword) = (From kwLink As KeywordLinkInfo In clause.GetAllKeywordLinks() Where kwLink.ToKeywordID = rItem.EntityID Select kwLink.ParentKeyword).ToList
                For Each kw As Keyword In relevantKeywords
                    Dim kwLink As KeywordLinkInfo = kw.GetKeywordLink(clause.EntityID)
                    kwLink.Remove(parentSystemIDs, isStructuralSave, False, False)
                Next
            Next

            ' The clause is resynced to its parent systems on its own, after its links have been
            ' removed.
            Entity.SyncLinkEntityToParentSystem(Me.ParentSpec, {clause}.ToList, parentSystemIDs, isStructuralSave, Nothing)
        Next

        'Only remove an entity if it cannot be a part of other system
        For Each clause As Entity In childEntities
            If clause.Type <> enumEntityType.SystemOutline AndAlso clause.UsedByCount = 0 Then
                ' Recursion keeps system outlines and any child still used elsewhere. index is
                ' passed ByRef, so progress adds up across the whole tree.
                clause.RemoveEntitySpidered(parentSystemIDs, isStructuralSave, binaryFileFlags, listener, totalEntitiesToRemove, index, removedIDs)
            End If
        Next

        ' Runs only after every child has been handled, so children are removed before their
        ' parent.
        If CanRemoveEntity(parentSystemIDs, binaryFileFlags) Then
            Me.Remove(parentSystemIDs, isStructuralSave)

            If (listener IsNot Nothing) AndAlso (Not _entitiesReported.Contains(ClauseTitleFull)) Then
                _entitiesReported.Add(ClauseTitleFull)
                ' Each reported entity adds 90 / totalEntitiesToRemove. For example, 45 entities
                ' add 2 each and reach 90. Once index is 90 or more, it stops growing.
                If index < 90 Then
                    Dim val As Decimal = 90 / totalEntitiesToRemove
                    index += val
                End If
                ' Convert.ToInt32 rounds half to even. The user state is an array holding Nothing
                ' first and the message second.
                listener.ReportProgress(Convert.ToInt32(index), {Nothing, String.Format("Removing {0} {1}", Me.FormatedNotation, ClauseTitleFull)})
            End If
        End If
    End Sub

    Private Sub RemoveSuperSystemLinks(ByVal parentSystemIDs As List(Of Guid), ByVal isStructuralSave As Boolean)
        Dim superSystems As List(Of Entity) = Me.GetParentEntities.ToList
        ' Link removal below is scoped to these super system IDs, while the rewritten keyword is
        ' saved for parentSystemIDs as a structural item.
        Dim superSystemIDs As List(Of Guid) = (From s As Entity In superSystems Select s.EntityID).Distinct.ToList
        If superSystems.Any Then
            For Each ss As Entity In superSystems
                Dim relevantKeywords As List(Of Keyword) = (From kwLink As KeywordLinkInfo In Me.GetAllKeywordLinks() Where kwLink.ToKeywordID = ss.EntityID Select kwLink.ParentKeyword).ToList
                For Each kw As Keyword In relevantKeywords
                    Dim kwLink As KeywordLinkInfo = kw.GetKeywordLink(Me.EntityID)
                    kwLink.Remove(superSystemIDs, isStructuralSave, False, False)
                    ' KeywordValue must be well-formed XML, and every RlEnt element in it must
                    ' carry an id attribute.
                    Dim xmlDoc As XElement = XElement.Parse(kw.KeywordValue)
                    ' ToList snapshots the matches first, because removing elements while
                    ' enumerating Descendants would break the enumeration.
                    For Each rlEnt As XElement In (From n In xmlDoc.Descendants(XName.Get("RlEnt", "")) Select n).ToList
                        If Not String.IsNullOrEmpty(rlEnt.Attribute("id").Value) AndAlso Me.EntityID.ToString = rlEnt.Attribute("id").Value Then
                            rlEnt.Remove()
                        End If
                    Next
                    kw.KeywordValue = xmlDoc.ToString
                    kw.Update(parentSystemIDs, SaveListItemType.Structural)
                Next
            Next
        End If

        ' Resync after all keyword edits, so the parent systems see the unlinked state.
        Entity.SyncLinkEntityToParentSystem(Me.ParentSpec, {Me}.ToList, superSystemIDs, isStructuralSave, Nothing)
    End Sub

    ''' <summary>
    ''' Remove current entity and spider the action.
    ''' </summary>
    ''' <param name="objEditorIDs">The list of editors that are doing the action.</param>
    ''' <param name="isStructural">Specify if this action is a structural save.</param>
    Public Overloads Sub Remove(ByVal objEditorIDs As List(Of Guid), ByVal isStructural As Boolean)
        '1. Remove all the links of type entity to source, keyword, schedule, space, source document and classification item.
        '2. Remove entity.

        Dim theEntity As Entity = (From s As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity) Where s.EntityID = Me.EntityID Select s).FirstOrDefault()

        ' The entity is read back from the cache by ID, and the cached instance is the one
        ' removed. If it is not cached, nothing happens.
        If theEntity IsNot Nothing Then
            'Remove linked external document
            Dim lstExternalDocument As List(Of ExternalDocument) = theEntity.GetExternalDocuments.ToList
            For Each extdoc As ExternalDocument In lstExternalDocument
                extdoc.Remove(objEditorIDs, isStructural, True, True)
            Next

            'Remove linked keywords
            Dim keywordsUsed As List(Of Keyword) = theEntity.GetAllKeywords.ToList
            For Each kwd As Keyword In keywordsUsed
                kwd.Remove(objEditorIDs, isStructural, False, False)
            Next

            'Remove linked schedule
            Dim lstScheduleLinks As List(Of ScheduleLinkInfo) = theEntity.GetScheduleLinks.ToList
            For Each link As ScheduleLinkInfo In lstScheduleLinks
                link.Remove(objEditorIDs, isStructural, False, False)
            Next

            'Remove linked space
            Dim lstSpaces As List(Of SpaceEntityLinkInfo) = theEntity.GetSpaces.ToList
            For Each item As SpaceEntityLinkInfo In lstSpaces
                item.Remove(objEditorIDs, isStructural, True, True)
            Next

            'Remove linked source documents
            Dim lstSourceDocument As List(Of SourceDocumentEntityLinkInfo) = theEntity.GetSourceDocumentLinks.ToList
            For Each sourceDocument As SourceDocumentEntityLinkInfo In lstSourceDocument
                sourceDocument.Remove(objEditorIDs, isStructural, True, True)
            Next

            ' Remove ClassificationItemEntityLinkInfo
            Dim lstClassificationItemLinks As List(Of ClassificationItemEntityLinkInfo) = theEntity.GetClassificationItemLinks.ToList
            For Each classificationItemLink As ClassificationItemEntityLinkInfo In lstClassificationItemLinks
                classificationItemLink.Remove(objEditorIDs, isStructural, True, True)
            Next

            'Remove all itself from datastore
            theEntity.Remove(objEditorIDs, isStructural, False, False)
        End If
    End Sub
    Private Function CanRemoveEntity(ByVal editorIDs As List(Of Guid), Optional binaryFileFlags As List(Of Tuple(Of Guid, Guid)) = Nothing) As Boolean
        Dim canRemove As Boolean
        If Me.IsPersisted Then
            ' A saved entity may go only when unused and without binary flags for these editors.
            ' editorIDs here receives the parent system IDs from RemoveEntitySpidered.
            canRemove = (Me.UsedByCount = 0) AndAlso (Me.GetBinaryFlags(editorIDs, binaryFileFlags) = False)
        Else
            Dim parentSystemIDs As Guid() = Me.GetParentSystemIDs
            ' An unsaved entity may go when unused, or when none of its parent systems are among
            ' editorIDs.
            If Me.UsedByCount = 0 OrElse (Me.UsedByCount > 0 AndAlso Not parentSystemIDs.Intersect(editorIDs).Any) Then
                canRemove = True
            Else
                canRemove = False
            End If
        End If
        Return canRemove
    End Function

#Region "Overridden "
    Public Overrides Function Equals(obj As Object) As Boolean

        If obj Is Nothing Then
            Return False
        End If

        ' Same runtime type compares by EntityID only. Any other type falls back to the base
        ' comparison.
        If obj.GetType IsNot Me.GetType Then
            Return MyBase.Equals(obj)
        End If

        Dim other As Entity = CType(obj, Entity)

        Return Object.Equals(Me.EntityID, other.EntityID)

    End Function

    ''' <summary>
    ''' Returns the hash code for this instance.
    ''' </summary>
    ''' <returns>Returns the hash code for this instance.</returns>
    Public Overrides Function GetHashCode() As Integer
        ' Matches Equals, which compares EntityID.
        Return Me.EntityID.GetHashCode()
    End Function
#End Region

#Region " ICacheItem "
    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            Dim entTypeName As String
            If Me.GetType() Is GetType(Entity) Then
                entTypeName = Me.GetType.Name
            Else
                ' Subclasses key under their immediate base type, so a direct subclass of Entity
                ' shares the "Entity|<id>" key with its base. A deeper subclass goes only one
                ' level up.
                entTypeName = Me.GetType.BaseType.Name
            End If
            Dim sKey As String = entTypeName & "|" & Me.EntityID.ToString()
            Return sKey.GetHashCode
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property EntityType As System.Type
        Get
            If Me.GetType() Is GetType(Entity) Then
                Return Me.GetType
            Else
                ' Kept in step with EntityKey, so cache type and key agree.
                Return Me.GetType.BaseType
            End If
        End Get
    End Property

#End Region

#Region "Methods"

#Region " Services "

    Public Function GetTotalServiceLevel() As Int32
        'Need to find the service level for the source document
        Dim total As Integer = 0
        Dim lstSourceDocumentLinks() As SourceDocumentEntityLinkInfo = Me.GetSourceDocumentLinks
        If lstSourceDocumentLinks IsNot Nothing AndAlso lstSourceDocumentLinks.Count > 0 Then
            For Each sdlink As SourceDocumentEntityLinkInfo In lstSourceDocumentLinks
                If Not sdlink Is Nothing Then
                    ' Service levels combine as bit flags. For example, 1 Or 4 gives 5, and a
                    ' repeated level adds nothing (2 Or 2 gives 2). With no links, the result is
                    ' 0.
                    total = total Or sdlink.SourceDocumentLink.ServiceLevel
                End If
            Next
        End If
        Return total
    End Function

#End Region

#Region " Source Document "

    ''' <summary>
    ''' This only builds the link objects. Nothing is saved or attached here.
    ''' </summary>
    Public Function SetSourceDocuments(ByVal lstSourceDocuments As List(Of SourceDocument), ByVal objParentEntityID As Guid, ByVal intLevel As Integer) As List(Of SourceDocumentEntityLinkInfo)
        Dim lstNewSourceDocumentLinks As New List(Of SourceDocumentEntityLinkInfo)
        For Each sd As SourceDocument In lstSourceDocuments
            lstNewSourceDocumentLinks.Add(New SourceDocumentEntityLinkInfo With {.EntityID = Me.EntityID, .SourceID = sd.SourceID, .Level = intLevel, .ParentSpec = Me.ParentSpec})
        Next
        Return lstNewSourceDocumentLinks
    End Function

#End Region

#Region " Guidance "

    Public Function GetLastValidateGuidanceDate() As Date

        Try
            Dim parentSourceEntityID As Guid = SourceEntityID.GetValueOrDefault

            ' OfficeMasterID takes priority when it is set and non-empty. Otherwise SourceEntityID
            ' is used, which is Guid.Empty when null.
            If OfficeMasterID.HasValue And OfficeMasterID.GetValueOrDefault <> Guid.Empty Then
                parentSourceEntityID = OfficeMasterID.GetValueOrDefault
            End If

            Dim validateGuidance As ValidateGuidance = (From va As ValidateGuidance In ParentSpec.CacheAccessor.Read(Of ValidateGuidance) Where va.ENTITY_ID = parentSourceEntityID Order By va.LastModifiedDate Descending).FirstOrDefault()

            If validateGuidance IsNot Nothing Then
                ' A newest guidance with no LastModifiedDate also yields Date.MinValue.
                Return validateGuidance.LastModifiedDate.GetValueOrDefault
            End If

            ' Date.MinValue means no guidance was found for this source.
            Return Date.MinValue

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetOutstandingValidateActions(ByVal bIncludeChildItemsValidateActions As Boolean) As List(Of ValidateAction)
        Try
            Return ParentSpec.GetOutstandingValidateActions(Me.EntityID, bIncludeChildItemsValidateActions, Me.IsBasedOnOfficeMaster(True))

        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Function HasOutstandingValidateActions(Optional ByVal bIncludeChildItemsValidateActions As Boolean = False) As Boolean
        Try
            ' Only actions from the current incomplete polling template count.
            Dim pollingID As Guid = ParentSpec.GetIncompleteValidatePollingIDOrEmpty()
            Dim bHasOutstandingValidateActions As Boolean = False
            If Me.Type = enumEntityType.SystemOutline Then
                ' For a system outline, an action matches directly or through super system IDs,
                ' and its checklist item must be this entity.
                bHasOutstandingValidateActions = ParentSpec.CacheAccessor.Read(Of ValidateAction).Where(Function(v) (v.ENTITY_ID = Me.EntityID OrElse v.SUPER_SYSTEM_IDS.Contains(Me.EntityID)) AndAlso v.CHECKLIST_ITEM_ID = Me.EntityID AndAlso v.POLLING_TEMPLATE_SPEC_ID = pollingID AndAlso v.IsComplete = False).Any
            ElseIf bIncludeChildItemsValidateActions Then
                ' Otherwise an action matches directly or when this entity is a clause evaluator
                ' key.
                bHasOutstandingValidateActions = ParentSpec.CacheAccessor.Read(Of ValidateAction).Where(Function(v) (v.ENTITY_ID = Me.EntityID OrElse v.CLAUSE_EVALUATORS_USED_IN_ENTITY.ContainsKey(Me.EntityID)) AndAlso v.POLLING_TEMPLATE_SPEC_ID = pollingID AndAlso v.IsComplete = False).Any
            Else
                bHasOutstandingValidateActions = ParentSpec.CacheAccessor.Read(Of ValidateAction).Where(Function(v) v.ENTITY_ID = Me.EntityID AndAlso v.POLLING_TEMPLATE_SPEC_ID = pollingID AndAlso v.IsComplete = False).Any
            End If
            Return bHasOutstandingValidateActions
        Catch ex As Exception
            Throw
        End Try

    End Function

#End Region

    Public Sub SwitchToUserCreated(editorIds As List(Of Guid), Optional saveListItemType As SaveListItemType = SaveListItemType.Editor)

        'delink the entity from all its source document
        Dim sdLinks As SourceDocumentEntityLinkInfo() = Me.GetSourceDocumentLinks
        ' Source links are dropped first, so the entity no longer inherits from its source
        ' documents.
        For Each sdLink As SourceDocumentEntityLinkInfo In sdLinks
            sdLink.Remove(editorIds, False, False, False)
        Next

        'switch the entity to user created
        Dim keywords As Keyword() = Me.GetKeywords()
        For Each kw As Keyword In keywords
            'Excluded order item requires Excluded to be True
            If kw.IsTemporaryValidate Then
                ' A temporary validate keyword is kept but marked excluded instead of being
                ' rejected.
                kw.IsTemporaryValidate = False
                kw.Excluded = True
            Else
                kw.RejectAndSwitchToUserCreated(False, True)
            End If
        Next

        'As Validate Review will be accepted/rejected only if user will click on Save button which will call Switch to User action.Its replacement form is OTO time.So,it will be rejected when done with OTO
        ValidateActionHelper.CurrentActionHelper().MarkAllItemsAsRejected(False, Nothing)
        Me.IsUserClause = True
        ' The suffix is appended on every call. For example, "A1" becomes "A1_USR", and a second
        ' call gives "A1_USR_USR".
        Me.GuidanceID = Me.GuidanceID & "_USR"

        'delink from office master entity
        Me.SourceEntityID = Guid.Empty
        ' The office master link is kept when editing the office master itself.
        If ParentSpec.IsOfficeMasterEditor = False Then
            'changed in case of Validates Review
            Me.OfficeMasterID = Nothing
        End If


        ' Saves through the overload taking editor IDs and a save type, using the requested save type.
        Me.Update(editorIds, saveListItemType)
        'send notification to clause form view model for updating the ui
        If Not ValidateActionHelper.CurrentActionHelper().SuppressNotificationToUI Then
            Dim hshParams As New Hashtable
            hshParams.Add("Specification", Me.ParentSpec)
            hshParams.Add("SwitchToUser", True)
            hshParams.Add("NewNumber", Me.GuidanceID)
            NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.SwitchToUser", Me, hshParams)

            With ValidateActionHelper.CurrentActionHelper()
                ' The accept or reject event is posted only when the helper's current item is this
                ' entity and its database update succeeded.
                If .ItemID = Me.EntityID And .SuccessfullyUpdatedInDB Then
                    'notification posted to convert the QPE icon to outstanding action icon in outline specifacation pane.
                    Dim eventName As String = ""
                    If .IsAccept Then
                        eventName = "Validate.Accepted"
                    ElseIf .IsReject Then
                        eventName = "Validate.Rejected"
                    End If
                    NotificationCentre.DefaultCentre.PostNotification(eventName, Me, hshParams)
                End If
            End With


        End If

    End Sub

#End Region


End Class
