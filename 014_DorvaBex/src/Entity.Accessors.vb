''' <summary>
''' Whether a system entity holds other systems (a super system) or clauses only.
''' </summary>
Public Enum enumSystemType
    System = 0
    SuperSystem = 1
End Enum

''' <summary>
''' The office master clause a clause is based on.
''' </summary>
Public Class OfficeMasterLinkInfo

    Public Sub New(ByVal objOfficeMasterID As Guid)
        Me.OfficeMasterID = objOfficeMasterID
    End Sub

    Public ReadOnly Property OfficeMasterID As Guid

End Class

Partial Public MustInherit Class Entity

    ''' <summary>
    ''' ValidateAction.Reference of an action that moves a clause.
    ''' </summary>
    Public Const ERROR_ENTITY_MOVED As String = "ERROR_ENTITY_MOVED"

    ''' <summary>
    ''' The classification code of this clause at one level (group, subgroup, work section, clause).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal objCawsLevel As ClassificationItem.enumCawsLevel) As String
        Get
            Return CawsLevel(objCawsLevel)
        End Get
    End Property

    Public ReadOnly Property CawsLevel(ByVal objCawsLevel As ClassificationItem.enumCawsLevel) As String
        Get
            If Me.PrimaryClassificationItem Is Nothing Then Return String.Empty
            Return Me.PrimaryClassificationItem.CAWSNotation(objCawsLevel)
        End Get
    End Property

    Public ReadOnly Property ClassificationItemNotation As String
        Get
            Return Me.Notation
        End Get
    End Property

    ''' <summary>
    ''' The system this clause is linked under (the first parent system link in the cache), or Nothing.
    ''' </summary>
    Public ReadOnly Property ParentSystem As Entity
        Get
            Dim objLink As EntityParentSystemLinkInfo = ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().
                FirstOrDefault(Function(l) l.EntityID = Me.EntityID AndAlso l.SystemID <> Me.EntityID)
            Return If(objLink Is Nothing, Nothing, objLink.SystemLink)
        End Get
    End Property

    Public ReadOnly Property ParentEntityID As Guid
        Get
            Dim objLink As EntityParentSystemLinkInfo = ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().
                FirstOrDefault(Function(l) l.EntityID = Me.EntityID AndAlso l.SystemID <> Me.EntityID)
            Return If(objLink Is Nothing, Guid.Empty, objLink.SystemID)
        End Get
    End Property

    Public ReadOnly Property ParentID As Guid
        Get
            Return ParentEntityID
        End Get
    End Property

    ''' <summary>
    ''' A super system holds other system outlines; any other entity counts as a plain system.
    ''' </summary>
    Public ReadOnly Property SystemType As enumSystemType
        Get
            Dim bHoldsSystems As Boolean = ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().
                Any(Function(l) l.SystemID = Me.EntityID AndAlso l.EntityID <> Me.EntityID AndAlso l.EntityLink IsNot Nothing AndAlso l.EntityLink.Type = enumEntityType.SystemOutline)
            Return If(bHoldsSystems, enumSystemType.SuperSystem, enumSystemType.System)
        End Get
    End Property

    ''' <summary>
    ''' The system above this one (see ParentSystem); the older name for it.
    ''' </summary>
    Public ReadOnly Property XParent As Entity
        Get
            Return ParentSystem
        End Get
    End Property

    ''' <summary>
    ''' A parked clause is left out of the specification's output.
    ''' </summary>
    Public ReadOnly Property Omit As Boolean
        Get
            Return Me.Status = EntityStatus.Parked
        End Get
    End Property

    ''' <summary>
    ''' The text a clause is listed and searched by: its full title.
    ''' </summary>
    Public ReadOnly Property Tag As String
        Get
            Return Me.ClauseTitleFull
        End Get
    End Property

    ''' <summary>
    ''' The classification item (section) the clause sits in.
    ''' </summary>
    Public ReadOnly Property ParentSection As ClassificationItem
        Get
            Return Me.PrimaryClassificationItem
        End Get
    End Property

    Public ReadOnly Property SectionTitle As String
        Get
            Return If(Me.PrimaryClassificationItem Is Nothing, String.Empty, Me.PrimaryClassificationItem.Title)
        End Get
    End Property

    Public ReadOnly Property SystemTypeID As Integer
        Get
            Return CInt(Me.Type)
        End Get
    End Property

    Public ReadOnly Property ServiceLevel As Integer
        Get
            Return GetTotalServiceLevel()
        End Get
    End Property

    ''' <summary>
    ''' True once the clause is queued to be deleted.
    ''' </summary>
    Public ReadOnly Property IsDeleted As Boolean
        Get
            Return ParentSpec IsNot Nothing AndAlso ParentSpec.SaveListManager.IsInSaveList(Me, SaveListManager.ActionTypes.Delete)
        End Get
    End Property

    ''' <summary>
    ''' The office master clause this clause is based on (OfficeMasterID set), else Nothing.
    ''' </summary>
    Public ReadOnly Property OfficeMasterLink As OfficeMasterLinkInfo
        Get
            Return If(Me.OfficeMasterID.HasValue, New OfficeMasterLinkInfo(Me.OfficeMasterID.Value), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The ID of the type keyword that holds the suffix shown in the title, or Guid.Empty.
    ''' </summary>
    Public ReadOnly Property EntityTitleKeywordID As Guid
        Get
            Dim objKeyword As Keyword = ParentSpec.CacheAccessor.Read(Of Keyword)().
                FirstOrDefault(Function(k) k.ParentEntityID.GetValueOrDefault() = Me.EntityID AndAlso k.IsTypeKeyword)
            Return If(objKeyword Is Nothing, Guid.Empty, objKeyword.KeywordID)
        End Get
    End Property

    Public Function GetFormatedGuidanceID() As String
        Return If(Me.GuidanceID, String.Empty)
    End Function

    ''' <summary>
    ''' The value of the named property of this clause (Nothing when there is none).
    ''' </summary>
    Public Function GetPropertyValue(ByVal strPropertyName As String) As Object
        Dim objProperty = Me.GetType().GetProperty(strPropertyName)
        If objProperty Is Nothing OrElse objProperty.GetIndexParameters().Length > 0 Then Return Nothing
        Return objProperty.GetValue(Me, Nothing)
    End Function

    Public Shared Function Readfunc(ByVal objType As enumEntityType, ByVal objSpec As Specification, ByVal objEntityID As Guid) As Entity
        Return objSpec.GetEntityByID(objEntityID)
    End Function

    ''' <summary>
    ''' The job file keeps no clause versions, so a revision read gives the current clause.
    ''' </summary>
    Public Shared Function ReadRevisionfunc(ByVal objType As enumEntityType, ByVal objSpec As Specification, ByVal objEntityID As Guid, ByVal intVersionID As Integer?) As Entity
        Return objSpec.GetEntityByID(objEntityID)
    End Function

    Public Shared Sub UpdateCheckoutInformation(ByVal objSpec As Specification, ByVal lstEntities As IEnumerable(Of Entity))
        For Each objEntity As Entity In lstEntities
            objEntity.UpdateCheckedOutInformation()
        Next
    End Sub

    Private Function IsValid(ByVal objDocument As ExternalDocument) As Boolean
        Return objDocument IsNot Nothing AndAlso Not objDocument.IsExcluded
    End Function

    Private Shared Function IsUniversalKeyword(ByVal objType As Keyword.KeywordTypes) As Boolean
        Return objType = Keyword.KeywordTypes.Universal
    End Function

    ''' <summary>
    ''' A link that uses this clause in a system (not excluded).
    ''' </summary>
    Private Function IsValidationOrCustomTag(ByVal objLink As EntityParentSystemLinkInfo) As Boolean
        Return objLink.EntityID = Me.EntityID AndAlso objLink.SystemID <> Me.EntityID AndAlso Not objLink.IsExcluded
    End Function

    ''' <summary>
    ''' A copy of this clause, of the same class, with the same data.
    ''' </summary>
    Protected Function CloneEntity() As Entity
        Dim objClone As Entity = CType(Activator.CreateInstance(Me.GetType(), New Object() {Me.ParentSpec}), Entity)
        CloneEntity(Me, objClone)
        Return objClone
    End Function

    ''' <summary>
    ''' Run once a new clause has its ID and created date: it starts with no pending change.
    ''' </summary>
    Public Overridable Sub OnSpecLoadFinished()
        Me.IsDirty = False
    End Sub

End Class
