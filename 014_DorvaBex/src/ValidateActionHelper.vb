''' <summary>
''' Holds the context of one accept or reject pass over validate actions and records new Office
''' Master validate guidance when keywords or entities change. Callers get the single shared
''' instance from CurrentActionHelper and call Init to set the item, parent IDs, flags and
''' specification. They then call MarkAllItemsAsAccepted, MarkAllItemsAsRejected or
''' RemoveValidateActionsForSystem. Resolving sets each matching outstanding action's status,
''' updates last-validated dates in an office master editor, and queues the action on the save list.
''' The guidance methods skip the item under resolution and may replace the stored specification.
''' Reset drops the instance so the next caller starts from defaults.
''' </summary>
Public Class ValidateActionHelper

#Region "Properties and Fields"
    ''' <summary>
    ''' Created on first use by CurrentActionHelper and shared by every caller until Reset clears
    ''' it.
    ''' </summary>
    Private Shared objInstance As ValidateActionHelper
    Public Property ItemID As Guid = Guid.Empty
    ''' <summary>
    ''' Holds a copy of the array passed to Init; resolving can remove entries from it, so it may
    ''' shrink during a pass.
    ''' </summary>
    Public Property ParentSystemOrPrelimIDs As List(Of Guid)
    Public Property IsAccept As Boolean = False
    Public Property IsReject As Boolean = False
    Public Property IsAcceptRejectChildren As Boolean = False
    Public Property SuppressNotificationToUI As Boolean = False
    ''' <summary>
    ''' Set by Init, and overwritten by the guidance methods when the item's ParentSpec is an office
    ''' master editor, so later calls on the same instance use that specification.
    ''' </summary>
    Private Property Specification As Specification

#Region "Editor Assignment"
    ''' <summary>
    ''' When set, entity-update actions belonging to a different parent are skipped during
    ''' resolving.
    ''' </summary>
    Public Property CurrentEditorID As Guid = Guid.Empty
#End Region

#Region "Save List Support"
    ''' <summary>
    ''' Becomes True at the end of every resolve pass, even when no action matched; nothing shown
    ''' sets it back except discarding the instance.
    ''' </summary>
    Public Property SuccessfullyUpdatedInDB As Boolean = False
#End Region

#End Region

#Region "Methods"

#Region "Init / Reset"
    ''' <summary>
    ''' Protected, so outside code cannot create instances directly and goes through
    ''' CurrentActionHelper.
    ''' </summary>
    Protected Sub New()

    End Sub
    Public Shared Function CurrentActionHelper() As ValidateActionHelper
        If objInstance Is Nothing Then objInstance = New ValidateActionHelper
        Return objInstance
    End Function

    ''' <summary>
    ''' Same as the full overload, with UI notifications not suppressed.
    ''' </summary>
    Public Sub Init(ByVal spec As Specification, ByVal objItemID As Guid, ByVal objParentSystemOrPrelimIDs() As Guid, ByVal bIsAccept As Boolean, ByVal bIsReject As Boolean, ByVal bIsAcceptRejectChildren As Boolean)
        Init(spec, objItemID, objParentSystemOrPrelimIDs, bIsAccept, bIsReject, bIsAcceptRejectChildren, False)
    End Sub
    Public Sub Init(ByVal spec As Specification, ByVal objItemID As Guid, ByVal objParentSystemOrPrelimIDs() As Guid, ByVal bIsAccept As Boolean, ByVal bIsReject As Boolean, ByVal bIsAcceptRejectChildren As Boolean, ByVal bSuppressNotificationToUI As Boolean)
        Specification = spec
        Me.ItemID = objItemID
        ' ToList copies the array, so later removals do not change the caller's array.
        Me.ParentSystemOrPrelimIDs = objParentSystemOrPrelimIDs.ToList
        Me.IsAccept = bIsAccept
        Me.IsReject = bIsReject
        Me.IsAcceptRejectChildren = bIsAcceptRejectChildren
        Me.SuppressNotificationToUI = bSuppressNotificationToUI
    End Sub

    ''' <summary>
    ''' Only the shared reference is cleared; the next CurrentActionHelper call builds a fresh
    ''' instance with default field values.
    ''' </summary>
    Public Sub Reset()
        objInstance = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' mark all  items as accepted
    ''' </summary>
    Public Sub MarkAllItemsAsAccepted(ByVal isStructural As Boolean, Optional ByVal listOfItemsToFind As List(Of Guid) = Nothing)
        ' With no list given, only the Init item is resolved.
        If listOfItemsToFind Is Nothing Then listOfItemsToFind = {ItemID}.ToList
        MarkAllItemsAsResolved(True, listOfItemsToFind, isStructural)
    End Sub

    ''' <summary>
    ''' mark all  items as rejected
    ''' </summary>
    Public Sub MarkAllItemsAsRejected(ByVal isStructural As Boolean, Optional ByVal listOfItemsToFind As List(Of Guid) = Nothing)
        If listOfItemsToFind Is Nothing Then listOfItemsToFind = {ItemID}.ToList
        MarkAllItemsAsResolved(False, listOfItemsToFind, isStructural)
    End Sub

    '''' <summary>
    '''' remove all locally cached validate action
    '''' </summary>
    Public Sub RemoveValidateActionsForSystem()
        ' Needs Init to have run first, since both Specification and ItemID come from it.
        Dim collection = Specification.GetOutstandingValidateActions(ItemID)
        For Each action In collection
            action.Remove({ItemID}.ToList, True, True, True)
        Next
    End Sub

    '''' <summary>
    '''' mark all items as accepted or rejected
    '''' </summary>
    Private Sub MarkAllItemsAsResolved(ByVal IsAccepted As Boolean, ByVal listOfItemsToFind As List(Of Guid), ByVal isStructural As Boolean)

        ' Actions linked to this polling ID are left alone, so a poll still in progress is not
        ' resolved here.
        Dim CurrentValidatePollingID = Specification.GetIncompleteValidatePollingIDOrEmpty()

        ' Selects outstanding actions whose ItemID is in the list and whose polling differs from
        ' the current one.
        Dim validateGuidance As List(Of ValidateAction) =
            Specification.CacheAccessor.Read(Of ValidateAction).
            Where(
                Function(vg) vg.ActionStatus = ValidateAction.ActionStatusType.OUTSTANDING _
                AndAlso (If(listOfItemsToFind.Contains(vg.ItemID), True, False)) _
                AndAlso vg.ValidateGuidanceLink.ValidatePollingID <> CurrentValidatePollingID).ToList

        ' No direct match for a single requested item is treated as the item being deleted or
        ' marked for deletion. Example: list {X} with zero matches falls back to actions whose
        ' parent is ItemID. Of those, it keeps the ones whose guidance source is X.
        Dim IsDeletedOrMarkedForDeletion As Boolean = (validateGuidance.Count = 0) And (listOfItemsToFind.Count = 1)

        'Child actions needs to be accepted
        If IsDeletedOrMarkedForDeletion Then
            Dim keywordActions As List(Of ValidateAction) = Specification.CacheAccessor.Read(Of ValidateAction).Where(
            Function(vg) vg.ParentSystemOrPrelimID = ItemID _
            AndAlso vg.ActionStatus = ValidateAction.ActionStatusType.OUTSTANDING _
            AndAlso vg.ValidateGuidanceLink.ValidatePollingID <> CurrentValidatePollingID).ToList
            For Each act In keywordActions
                If listOfItemsToFind.Contains(act.ValidateGuidanceLink.SourceItemID) Then
                    validateGuidance.Add(act)
                End If
            Next
        End If

        For Each vg In validateGuidance
            Select Case vg.ValidateGuidanceLink.ValidateFlagType
                Case ValidateUtil.ActionType.BY_ENTITIES_ENTITY_UPDATE
                    ' An entity-update action owned by another parent keeps its outstanding
                    ' status. That parent is removed from ParentSystemOrPrelimIDs so it is not
                    ' sent with later save-list entries.
                    If Not CurrentEditorID.Equals(Guid.Empty) AndAlso Not vg.ParentSystemOrPrelimID.Equals(CurrentEditorID) Then
                        If ParentSystemOrPrelimIDs.Contains(vg.ParentSystemOrPrelimID) Then
                            ParentSystemOrPrelimIDs.Remove(vg.ParentSystemOrPrelimID)
                        End If
                        Continue For
                    End If
            End Select
            If IsAccepted Then
                vg.ActionStatus = ValidateAction.ActionStatusType.ACCEPTED
            Else
                vg.ActionStatus = ValidateAction.ActionStatusType.REJECTED
            End If
            ' Last-validated dates are written before the action is queued, and only in an office
            ' master editor.
            If Specification.IsOfficeMasterEditor Then
                UpdateLastValidatedDates(vg)
            End If
            ' Non-structural actions go to the editor save list with a snapshot of the parent IDs
            ' as they stand now. Structural actions go to the structural list without parent IDs.
            If Not isStructural Then
                If ParentSystemOrPrelimIDs IsNot Nothing Then
                    Specification.SaveListManager.AddToSaveList(vg, SaveListManager.ActionTypes.Update, ParentSystemOrPrelimIDs.ToList, SaveListItemType.Editor)
                Else
                    Specification.SaveListManager.AddToSaveList(vg, SaveListManager.ActionTypes.Update, SaveListItemType.Editor)
                End If
            Else
                Specification.SaveListManager.AddToSaveList(vg, SaveListManager.ActionTypes.Update, SaveListItemType.Structural)
            End If
        Next

        ' Set even when no action was queued.
        SuccessfullyUpdatedInDB = True
    End Sub

    ''' <summary>
    ''' Updates the OM Last validated flags
    ''' </summary>
    ''' <param name="action">Validate action to be resolved</param>
    Private Sub UpdateLastValidatedDates(ByVal action As ValidateAction)
        ' Entity flag types update the entity's dates and keyword flag types update the keyword's
        ' dates. Both use the guidance link's LastModifiedDate converted with CDate, and the
        ' ItemID of the action.
        Select Case action.ValidateGuidanceLink.ValidateFlagType
            Case ValidateUtil.ActionType.BY_ENTITIES_ENTITY_UPDATE, ValidateUtil.ActionType.BY_NONE_ENTITY_MOVE_ADD, ValidateUtil.ActionType.BY_NONE_ENTITY_MOVE_REMOVE, ValidateUtil.ActionType.BY_UNSTRUCTURED_ENTITY_IDREF_ADD, ValidateUtil.ActionType.BY_UNSTRUCTURED_ENTITY_IDREF_REMOVE, ValidateUtil.ActionType.BY_UNSTRUCTURED_ENTITY_EXTREFS_ADD, ValidateUtil.ActionType.BY_UNSTRUCTURED_ENTITY_EXTREFS_REMOVE
                UpdateEntityLastValidatedDates(action.ItemID, CDate(action.ValidateGuidanceLink.LastModifiedDate))
            Case ValidateUtil.ActionType.BY_NONE_KEYWORD_UPDATE, ValidateUtil.ActionType.BY_NONE_KEYWORD_MOVE_ADD, ValidateUtil.ActionType.BY_NONE_KEYWORD_MOVE_REMOVE, ValidateUtil.ActionType.BY_ENTITIES_KEYWORD_UPDATE, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_UPDATE, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_ADD, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_REMOVE, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_EXTREFS_ADD, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_EXTREFS_REMOVE, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_IDREF_ADD, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_IDREF_REMOVE
                UpdateKeywordLastValidatedDates(action.ItemID, CDate(action.ValidateGuidanceLink.LastModifiedDate))
                'Other Actions do not have LastOMValidatedDate or LastQUAVOVEXValidatedDate to update
        End Select
    End Sub

    ''' <summary>
    ''' Updates the OM Last validated flags for Office Masters
    ''' </summary>
    Private Sub UpdateEntityLastValidatedDates(ByVal entityID As Guid, ByVal lastValidatedDate As Date)
        Dim objEntity As Entity = Specification.GetEntityByID(entityID)
        If objEntity IsNot Nothing Then
            objEntity.LastQUAVOVEXValidatedDate = lastValidatedDate
            ' For a Guid, Nothing converts to Guid.Empty, so both tests are the same.
            ' LastOMValidatedDate is written only when OfficeMasterID is null or empty.
            ' LastQUAVOVEXValidatedDate is always written.
            If objEntity.OfficeMasterID.GetValueOrDefault = Nothing Or objEntity.OfficeMasterID.GetValueOrDefault = Guid.Empty Then
                objEntity.LastOMValidatedDate = lastValidatedDate
            End If
            ' Saved through the structural save list.
            objEntity.Update(True, Nothing, SaveListItemType.Structural)
        End If
    End Sub

    ''' <summary>
    ''' Updates the OM Last validated flags for Office Masters
    ''' </summary>
    Private Sub UpdateKeywordLastValidatedDates(ByVal keywordID As Guid, ByVal lastValidatedDate As Date)
        Dim objKeyword As Keyword = Specification.GetKeywordByID(keywordID)
        If objKeyword IsNot Nothing Then
            objKeyword.LastQUAVOVEXValidatedDate = lastValidatedDate
            If objKeyword.OfficeMasterID.GetValueOrDefault = Nothing Or objKeyword.OfficeMasterID.GetValueOrDefault = Guid.Empty Then
                objKeyword.LastOMValidatedDate = lastValidatedDate
            End If
            ' Same date rules as the entity path, saved through the structural save list.
            objKeyword.Update(True, False, False, Nothing, SaveListItemType.Structural)
        End If
    End Sub

#Region "Methods: Create"
    ''' <summary>
    ''' Lets the guidance methods skip the item currently being accepted or rejected.
    ''' </summary>
    Private Function IsCurrentAction(ByVal id As Guid) As Boolean
        Return id = ItemID
    End Function

    ''' <summary>
    ''' Records Office Master validate guidance for a changed keyword
    ''' </summary>
    Public Function UpdateKeywordOMValidateGuidance(ByVal item As Keyword, Optional ByVal isMoved As Boolean = False) As Boolean
        Dim retVal As Boolean = False
        ' Skips the keyword when it, or its parent entity, is the item under resolution.
        If Not IsCurrentAction(item.KeywordID) AndAlso Not IsCurrentAction(item.ParentEntityID) Then
            If item.ParentSpec IsNot Nothing AndAlso item.ParentSpec.IsOfficeMasterEditor Then Specification = item.ParentSpec
            ' Existing unstructured keyword-update guidance for this keyword suppresses the rename
            ' and exclusion records, but not value changes.
            Dim entityHasGuidance As Boolean = Specification.CacheAccessor.Read(Of ValidateGuidance).Where(Function(f) f.SourceItemID = item.KeywordID AndAlso f.ValidateFlagType = ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_UPDATE).Any()
            ' Branches are checked in order, so only the first matching change is recorded. For
            ' example, a keyword with both a name change and a value change records only the
            ' rename.
            If item.Changes.ContainsKey("KeywordName") AndAlso item.Changes("KeywordName") IsNot Nothing Then
                If Not entityHasGuidance Then
                    retVal = RecordChangeForOfficeMasters(Specification, item.KeywordID, ValidateUtil.ActionType.UPDATE_CI_RENAMED_OM)
                End If
                Return retVal
            ElseIf item.Changes.ContainsKey("KeywordValue") Then
                Dim validateActionFlag As ValidateUtil.ActionType
                ' Changes("KeywordValue") is compared as the earlier value with
                ' KeywordValueInnerText as the current one. "5" to "" gives REMOVED, "" to "7"
                ' gives ADDED, and "5" to "7" gives UPDATED. Both empty records nothing and
                ' returns False.
                If String.IsNullOrEmpty(item.KeywordValueInnerText) AndAlso Not String.IsNullOrEmpty(item.Changes("KeywordValue")) Then
                    'value has been removed
                    validateActionFlag = ValidateUtil.ActionType.UPDATE_DVAL_REMOVED
                    retVal = RecordChangeForOfficeMasters(Specification, item.KeywordID, validateActionFlag)
                ElseIf Not String.IsNullOrEmpty(item.KeywordValueInnerText) Then
                    If String.IsNullOrEmpty(item.Changes("KeywordValue")) Then
                        'value has been added
                        validateActionFlag = ValidateUtil.ActionType.UPDATE_DVAL_ADDED
                    Else
                        'value has been updated
                        validateActionFlag = ValidateUtil.ActionType.UPDATE_DVAL_UPDATED
                    End If
                    retVal = RecordChangeForOfficeMasters(Specification, item.KeywordID, validateActionFlag)
                End If
                Return retVal
            ElseIf item.Changes.ContainsKey("Excluded") AndAlso item.IsExcluded Then
                'Check to see if there is any outstanding ValidateGuidance for this Keyword
                'If so, don't record changes.
                If Not entityHasGuidance Then
                    retVal = RecordChangeForOfficeMasters(Specification, item.KeywordID, ValidateUtil.ActionType.UPDATE_CI_REMOVED)
                End If
                Return retVal
            ElseIf isMoved Then
                retVal = RecordChangeForOfficeMasters(Specification, item.ParentEntityID, ValidateUtil.ActionType.UPDATE_CLS_RESTRUCTURED)
                Return retVal
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Records Office Master validate guidance for an added keyword
    ''' </summary>
    Public Function AddKeywordOMValidateGuidance(ByVal item As Keyword, Optional ByVal guidanceXML As String = Nothing) As Boolean
        Dim retVal As Boolean = False
        ' Records guidance for every added keyword except one that belongs to the item under
        ' resolution.
        If Not IsCurrentAction(item.KeywordID) AndAlso Not IsCurrentAction(item.ParentEntityID) Then
            If item.ParentSpec IsNot Nothing AndAlso item.ParentSpec.IsOfficeMasterEditor Then Specification = item.ParentSpec
            retVal = RecordChangeForOfficeMasters(Specification, item.KeywordID, ValidateUtil.ActionType.UPDATE_CI_ADDED, guidanceXML)
            Return retVal
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Records Office Master validate guidance for a renamed entity
    ''' </summary>
    Public Function UpdateEntityOMValidateGuidance(ByVal item As Entity) As Boolean
        Dim retVal As Boolean = False
        ' Only a Title change records guidance; other entity changes return False.
        If Not IsCurrentAction(item.EntityID) Then
            If item.ParentSpec IsNot Nothing AndAlso item.ParentSpec.IsOfficeMasterEditor Then Specification = item.ParentSpec

            If item.Changes.ContainsKey("Title") Then
                retVal = RecordChangeForOfficeMasters(Specification, item.EntityID, ValidateUtil.ActionType.UPDATE_CLS_RENAMED)
                Return retVal
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Returns True only when new guidance was added. Returns False outside an office master
    ''' editor, when guidance with the same source and flag already exists, or when any exception is
    ''' thrown, which is swallowed.
    ''' </summary>
    Private Function RecordChangeForOfficeMasters(ByVal objSpecification As Specification, ByVal sourceItemID As Guid, ByVal enmFlagType As ValidateUtil.ActionType, Optional ByVal guidanceXML As String = Nothing) As Boolean
        Try
            If objSpecification.IsOfficeMasterEditor Then
                ' Keeps at most one guidance per source item and flag type.
                If objSpecification.CacheAccessor.Read(Of ValidateGuidance).Where(Function(f) f.SourceItemID = sourceItemID AndAlso f.ValidateFlagType = enmFlagType).Any Then Return False
                Dim VG As ValidateGuidance = ValidateGuidance.CreateNewValidateGuidance(objSpecification)
                VG.ValidateFlagType = enmFlagType
                VG.LastModifiedDate = Date.Now
                VG.SourceItemID = sourceItemID
                VG.TechnicalChangeType = ValidateAction.TechnicalChangeTypes.NO_CHANGE
                VG.GuidanceXML = guidanceXML
                VG.SourceType = ValidateAction.SourceTypes.OFFICE_MASTER
                ' Queued on the structural save list.
                VG.Add(False, Nothing, SaveListItemType.Structural)
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#End Region
End Class
