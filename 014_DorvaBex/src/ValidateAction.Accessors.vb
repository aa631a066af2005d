Partial Public Class ValidateAction

    ''' <summary>
    ''' The ActionStatus values under the names the validate helper uses.
    ''' </summary>
    Public Enum ActionStatusType
        OUTSTANDING = ValidateActionStatus.Pending
        ACCEPTED = ValidateActionStatus.Accepted
        REJECTED = ValidateActionStatus.Rejected
    End Enum

    ''' <summary>
    ''' ValidateGuidance.TechnicalChangeType values.
    ''' </summary>
    Public Enum TechnicalChangeTypes
        NO_CHANGE = ValidateGuidance.enumValidateTechnicalChangeType.NoTechnicalChange
        HAS_CHANGE = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
    End Enum

    ''' <summary>
    ''' ValidateGuidance.SourceType values: the vendor's guidance or an office master.
    ''' </summary>
    Public Enum SourceTypes
        QUAVOVEX = ValidateResultWrapper.SourceType.QUAVOVEX
        OFFICE_MASTER = ValidateResultWrapper.SourceType.OfficeMaster
    End Enum

    Private ReadOnly Property Guidance As ValidateGuidance
        Get
            If ParentSpec Is Nothing Then Return Nothing
            Return ValidateGuidanceLink
        End Get
    End Property

    ''' <summary>
    ''' True once the action is accepted or rejected.
    ''' </summary>
    Public ReadOnly Property Complete As Boolean?
        Get
            Return ActionStatus.HasValue AndAlso ActionStatus.Value <> ValidateActionStatus.Pending
        End Get
    End Property

    Public ReadOnly Property IsComplete As Boolean
        Get
            Return Complete.GetValueOrDefault()
        End Get
    End Property

    Public ReadOnly Property IsReject As Boolean
        Get
            Return ActionStatus.GetValueOrDefault() = ValidateActionStatus.Rejected
        End Get
    End Property

    Public ReadOnly Property HasReviewerApproved As Boolean
        Get
            Return ActionStatus.GetValueOrDefault() = ValidateActionStatus.Accepted
        End Get
    End Property

    ''' <summary>
    ''' The polling run that brought the guidance of this action.
    ''' </summary>
    Public ReadOnly Property ValidatePollingID As Guid
        Get
            Dim objGuidance As ValidateGuidance = Guidance
            Return If(objGuidance Is Nothing, Guid.Empty, objGuidance.ValidatePollingID.GetValueOrDefault())
        End Get
    End Property

    Public ReadOnly Property POLLING_TEMPLATE_SPEC_ID As Guid
        Get
            Return ValidatePollingID
        End Get
    End Property

    Public ReadOnly Property PollingID As String
        Get
            Return ValidatePollingID.ToString()
        End Get
    End Property

    Public ReadOnly Property ParentSystemID As Guid?
        Get
            Return ParentSystemOrPrelimID
        End Get
    End Property

    Public ReadOnly Property SourceType As Integer?
        Get
            Dim objGuidance As ValidateGuidance = Guidance
            Return If(objGuidance Is Nothing, CType(Nothing, Integer?), objGuidance.SourceType)
        End Get
    End Property

    ''' <summary>
    ''' The item (clause or keyword) the action is on, under its older names.
    ''' </summary>
    Public ReadOnly Property ENTITY_ID As Guid
        Get
            Return ItemID
        End Get
    End Property

    Public ReadOnly Property CHECKLIST_ITEM_ID As Guid
        Get
            Return ItemID
        End Get
    End Property

    Public ReadOnly Property EntityID As Guid
        Get
            Return ItemID
        End Get
    End Property

    Public ReadOnly Property ObjectGUID As Guid
        Get
            Return ItemID
        End Get
    End Property

    ''' <summary>
    ''' The systems above the item.
    ''' </summary>
    Public ReadOnly Property SUPER_SYSTEM_IDS As List(Of Guid)
        Get
            Dim lstIDs As New List(Of Guid)
            If ParentSystemOrPrelimID.HasValue Then lstIDs.Add(ParentSystemOrPrelimID.Value)
            Return lstIDs
        End Get
    End Property

    ''' <summary>
    ''' The clause that holds the item, keyed to the item.
    ''' </summary>
    Public ReadOnly Property CLAUSE_EVALUATORS_USED_IN_ENTITY As Dictionary(Of Guid, Guid)
        Get
            Dim dicClauses As New Dictionary(Of Guid, Guid)
            If ParentEntityID.HasValue Then dicClauses.Add(ParentEntityID.Value, ItemID)
            Return dicClauses
        End Get
    End Property

    Public ReadOnly Property DateSaved As DateTime?
        Get
            Return DateLastModified
        End Get
    End Property

    Private ReadOnly Property FlagType As Integer
        Get
            Dim objGuidance As ValidateGuidance = Guidance
            Return If(objGuidance Is Nothing, -1, objGuidance.ValidateFlagType.GetValueOrDefault(-1))
        End Get
    End Property

    Public ReadOnly Property IsReNumber As Boolean
        Get
            Return FlagType = ValidateGuidance.enumValidateFlagType.NumberChanged OrElse FlagType = ValidateGuidance.enumValidateFlagType.ClauseRestructured
        End Get
    End Property

    ''' <summary>
    ''' An action on the external references of a clause or keyword.
    ''' </summary>
    Public ReadOnly Property IsReferenceDocument As Boolean
        Get
            Select Case FlagType
                Case ValidateUtil.ActionType.BY_UNSTRUCTURED_ENTITY_EXTREFS_ADD, ValidateUtil.ActionType.BY_UNSTRUCTURED_ENTITY_EXTREFS_REMOVE,
                     ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_EXTREFS_ADD, ValidateUtil.ActionType.BY_UNSTRUCTURED_KEYWORD_EXTREFS_REMOVE
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Entity.ERROR_ENTITY_MOVED for an action that moves a clause, else empty.
    ''' </summary>
    Public ReadOnly Property Reference As String
        Get
            Select Case FlagType
                Case ValidateUtil.ActionType.BY_NONE_ENTITY_MOVE_ADD, ValidateUtil.ActionType.BY_NONE_ENTITY_MOVE_REMOVE
                    Return Entity.ERROR_ENTITY_MOVED
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    ''' <summary>
    ''' For a move: the clause the moved item sat in.
    ''' </summary>
    Public ReadOnly Property Param2 As Guid
        Get
            Return ParentEntityID.GetValueOrDefault()
        End Get
    End Property

End Class

Partial Public Class ValidateGuidance

    ''' <summary>
    ''' Flags set by the clause code (6 and 26 are the renumbering flags the technical-change report
    ''' looks for); the ValidateUtil.ActionType values share the column from 100 up.
    ''' </summary>
    Public Enum enumValidateFlagType
        TitleChanged = 1
        ClassificationChanged = 2
        ClauseAdded = 3
        NumberChanged = 6
        ClauseRestructured = 26
    End Enum

    Public Enum enumValidateTechnicalChangeType
        NoTechnicalChange = 0
        HasTechnicalChange = 1
    End Enum

    Public ReadOnly Property Action As ValidateGuidanceLink.enumActionType
        Get
            Select Case ValidateFlagType.GetValueOrDefault(-1)
                Case enumValidateFlagType.NumberChanged, enumValidateFlagType.ClauseRestructured
                    Return ValidateGuidanceLink.enumActionType.Renumber
                Case enumValidateFlagType.ClauseAdded, ValidateUtil.ActionType.UPDATE_CI_ADDED
                    Return ValidateGuidanceLink.enumActionType.Add
                Case Else
                    Return ValidateGuidanceLink.enumActionType.Update
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The item the guidance is about, under its older names.
    ''' </summary>
    Public ReadOnly Property ENTITY_ID As Guid
        Get
            Return SourceItemID
        End Get
    End Property

    Public ReadOnly Property ItemID As Guid
        Get
            Return SourceItemID
        End Get
    End Property

    Public ReadOnly Property SourceID As Guid
        Get
            Return SourceItemID
        End Get
    End Property

End Class

Partial Public Class ValidatePolling

    Public ReadOnly Property DateSaved As Date?
        Get
            Return StartDate
        End Get
    End Property

    Public ReadOnly Property LastModifiedDate As Date?
        Get
            Return StartDate
        End Get
    End Property

End Class

''' <summary>
''' What validate guidance asks of a clause.
''' </summary>
Public NotInheritable Class ValidateGuidanceLink

    Public Enum enumActionType
        Update = 0
        Renumber = 1
        Add = 2
    End Enum

End Class

''' <summary>
''' How a technical change is published: the TechnicalChangeType of guidance that deletes.
''' </summary>
Public Enum PublishingType
    None = ValidateGuidance.enumValidateTechnicalChangeType.NoTechnicalChange
    Add = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
    Delete = 2
End Enum

Namespace QUAVOVEX

    ''' <summary>
    ''' TechnicalChangeType values as the technical-change report groups them.
    ''' </summary>
    Public NotInheritable Class Enums

        Public Enum TechnicalChangeType
            Not_Added = ValidateGuidance.enumValidateTechnicalChangeType.NoTechnicalChange
            Added = ValidateGuidance.enumValidateTechnicalChangeType.HasTechnicalChange
        End Enum

    End Class

End Namespace
