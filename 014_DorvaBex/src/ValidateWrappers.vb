''' <summary>
''' Where validate guidance comes from: the vendor's own guidance or an office master.
''' </summary>
Public Class ValidateResultWrapper

    Public Enum SourceType
        QUAVOVEX = 0
        OfficeMaster = 1
    End Enum

    ' The guidance about one source item (a vendor or office master clause, keyword or
    ' classification item), as polling brings it.
    Public Property SourceItemID As Guid
    Public Property Source As SourceType
    Public Property ValidateFlagType As Integer
    Public Property TechnicalChangeType As Integer
    Public Property Title As String
    Public Property GuidanceXML As String
    Public Property AuthorID As String
    Public Property EditorID As String
    Public Property LastModifiedDate As DateTime?

End Class

''' <summary>
''' One clause, keyword or classification item sent to be validated, with the system or
''' preliminary it sits under.
''' </summary>
Public Class ValidateItemWrapper

    Public Enum SourceType
        QUAVOVEX = ValidateResultWrapper.SourceType.QUAVOVEX
        OfficeMaster = ValidateResultWrapper.SourceType.OfficeMaster
    End Enum

    Public Enum ItemWrapperType
        Entity = 0
        Keyword = 1
        ClassificationItem = 2
    End Enum

    Public Property ItemID As Guid
    Public Property SourceItemID As Guid
    Public Property OfficeMasterItemID As Guid
    Public Property ParentSystemOrPrelimID As Guid
    Public Property ParentSystemOrPrelimNotation As String
    Public Property ParentEntityID As Guid?
    Public Property ItemType As ItemWrapperType
    Public Property ItemSourceType As SourceType
    Public Property LastValidatedDate As DateTime
    Public Property IsParked As Boolean?
    Public Property IsExcluded As Boolean?

End Class

''' <summary>
''' A clause that validate guidance proposes to add, waiting to be accepted or rejected.
''' </summary>
Public Class ValidateAddedClauseWrapper

    Public Property Notation As String
    Public Property SourceID As Guid
    Public Property Title As String
    Public Property Source As ValidateResultWrapper.SourceType
    Public Property ParentSystemOrPrelimID As Guid
    Public Property ContractNumbers As New List(Of Integer)

End Class

''' <summary>
''' An office master clause and the validate guidance recorded against it.
''' </summary>
Public Class ValidateOMGuidanceWrapper

    Public Property EntityID As Guid
    Public Property SourceEntityID As Guid?
    Public Property EntityType As Entity.enumEntityType
    Public Property Notation As String
    Public Property Title As String

End Class

''' <summary>
''' The technical change flags that validate guidance records.
''' </summary>
Public Class ValidateUtil

    Public Enum ActionType
        BY_ENTITIES_ENTITY_UPDATE = 100
        BY_ENTITIES_KEYWORD_UPDATE
        BY_NONE_ENTITY_MOVE_ADD
        BY_NONE_ENTITY_MOVE_REMOVE
        BY_NONE_KEYWORD_MOVE_ADD
        BY_NONE_KEYWORD_MOVE_REMOVE
        BY_NONE_KEYWORD_UPDATE
        BY_UNSTRUCTURED_ENTITY_EXTREFS_ADD
        BY_UNSTRUCTURED_ENTITY_EXTREFS_REMOVE
        BY_UNSTRUCTURED_ENTITY_IDREF_ADD
        BY_UNSTRUCTURED_ENTITY_IDREF_REMOVE
        BY_UNSTRUCTURED_KEYWORD_ADD
        BY_UNSTRUCTURED_KEYWORD_EXTREFS_ADD
        BY_UNSTRUCTURED_KEYWORD_EXTREFS_REMOVE
        BY_UNSTRUCTURED_KEYWORD_IDREF_ADD
        BY_UNSTRUCTURED_KEYWORD_IDREF_REMOVE
        BY_UNSTRUCTURED_KEYWORD_REMOVE
        BY_UNSTRUCTURED_KEYWORD_UPDATE
        UPDATE_CI_ADDED
        UPDATE_CI_MOVED
        UPDATE_CI_REMOVED
        UPDATE_CI_RENAMED_OM
        UPDATE_CI_RENAMED_QUAVOVEX
        UPDATE_CLS_RENAMED
        UPDATE_CLS_RESTRUCTURED
        UPDATE_DVAL_ADDED
        UPDATE_DVAL_REMOVED
        UPDATE_DVAL_UPDATED
    End Enum

End Class
