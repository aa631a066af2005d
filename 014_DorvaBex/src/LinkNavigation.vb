' Navigation members that the code reads on the link and record classes under older names; each
' one answers from the columns and links the class already holds.

Partial Public Class EntityParentSystemLinkInfo

    Public ReadOnly Property Entity As Entity
        Get
            Return EntityLink
        End Get
    End Property

    Public ReadOnly Property ParentEntity As Entity
        Get
            Return SystemLink
        End Get
    End Property

    Public ReadOnly Property ParentSystemId As Guid
        Get
            Return SystemID
        End Get
    End Property

    Public ReadOnly Property EntityType As Entity.enumEntityType
        Get
            Return If(EntityLink Is Nothing, Entity.enumEntityType.Generic, EntityLink.Type)
        End Get
    End Property

    Public ReadOnly Property EntityNotation As String
        Get
            Return If(EntityLink Is Nothing, Nothing, EntityLink.Notation)
        End Get
    End Property

    ''' <summary>
    ''' The link table keeps no order of its own, so the clauses follow their own sort order.
    ''' </summary>
    Public ReadOnly Property SortOrder As Integer
        Get
            Return If(EntityLink Is Nothing, 0, EntityLink.SortOrder.GetValueOrDefault())
        End Get
    End Property

    ''' <summary>
    ''' The job file keeps no clause versions.
    ''' </summary>
    Public ReadOnly Property VersionId As Integer?
        Get
            Return Nothing
        End Get
    End Property

End Class

Partial Public Class ClassificationItemEntityLinkInfo

    Public ReadOnly Property Entity As Entity
        Get
            Return EntityLink
        End Get
    End Property

    Public ReadOnly Property ClassificationItem As ClassificationItem
        Get
            Return ClassificationItemLink
        End Get
    End Property

End Class

Partial Public Class KeywordLinkInfo

    Public ReadOnly Property Entity As Entity
        Get
            Return ChildEntity
        End Get
    End Property

    Public ReadOnly Property Keyword As Keyword
        Get
            Return ParentKeyword
        End Get
    End Property

    ''' <summary>
    ''' The clause that holds the linking keyword.
    ''' </summary>
    Public ReadOnly Property Parent As Entity
        Get
            Return If(ParentKeyword Is Nothing, Nothing, ParentKeyword.ParentEntity)
        End Get
    End Property

    ''' <summary>
    ''' The ID of the clause that holds the linking keyword.
    ''' </summary>
    Public ReadOnly Property ToKeywordID As Guid
        Get
            Return If(ParentKeyword Is Nothing, Guid.Empty, ParentKeyword.ParentEntityID.GetValueOrDefault())
        End Get
    End Property

    Public ReadOnly Property ClauseGuid As String
        Get
            Return If(ChildEntityID = Guid.Empty, Nothing, ChildEntityID.ToString())
        End Get
    End Property

End Class

Partial Public Class ContractLinkInfo

    Public ReadOnly Property SourceID As Guid
        Get
            Return EntityID
        End Get
    End Property

    Public ReadOnly Property LinkSourceID As Guid
        Get
            Return ContractID
        End Get
    End Property

    Public ReadOnly Property ParentEntityID As Guid
        Get
            Dim objEntity As Entity = GetEntityLink
            Return If(objEntity Is Nothing, Guid.Empty, objEntity.ParentEntityID)
        End Get
    End Property

End Class

Partial Public Class DrawingAndDocumentLinkInfo

    Public ReadOnly Property Drawing As DrawingAndDocument
        Get
            Dim objItem As DrawingAndDocument = DrawingAndDocument
            Return If(objItem IsNot Nothing AndAlso objItem.Type = DrawingAndDocument.enumDrawingAndDocumentTypes.DRAWING, objItem, Nothing)
        End Get
    End Property

    Public ReadOnly Property Document As DrawingAndDocument
        Get
            Dim objItem As DrawingAndDocument = DrawingAndDocument
            Return If(objItem IsNot Nothing AndAlso objItem.Type <> DrawingAndDocument.enumDrawingAndDocumentTypes.DRAWING, objItem, Nothing)
        End Get
    End Property

End Class

Partial Public Class DrawingAndDocument

    Public ReadOnly Property IsDeleted As Boolean
        Get
            Return ParentSpec IsNot Nothing AndAlso ParentSpec.SaveListManager.IsInSaveList(Me, SaveListManager.ActionTypes.Delete)
        End Get
    End Property

    ''' <summary>
    ''' Drawings and documents are listed by their reference.
    ''' </summary>
    Public ReadOnly Property Coordinator As String
        Get
            Return Reference
        End Get
    End Property

End Class

Partial Public Class EntityReportLinkInfo

    Public ReadOnly Property SourceEntityID As Guid
        Get
            Return EntityID
        End Get
    End Property

    Public ReadOnly Property ReportAlias As Report
        Get
            Return ReportLink
        End Get
    End Property

End Class

Partial Public Class Report

    Public ReadOnly Property Name As String
        Get
            Return ReportName
        End Get
    End Property

End Class

Partial Public Class SourceDocumentEntityLinkInfo

    Public ReadOnly Property SourceDocument As SourceDocument
        Get
            Return SourceDocumentLink
        End Get
    End Property

End Class

Partial Public Class ScheduleLinkInfo

    Public ReadOnly Property Schedule As Schedule
        Get
            Return ScheduleLink
        End Get
    End Property

End Class

Partial Public Class ExternalDocument

    ''' <summary>
    ''' The keyword whose value holds the external link of this document (an EL element with its LinkID).
    ''' </summary>
    Public ReadOnly Property KeywordID As Guid
        Get
            If String.IsNullOrEmpty(LinkID) Then Return Guid.Empty
            Dim strMarker As String = "id=""" & LinkID & """"
            Dim objKeyword As Keyword = ParentSpec.CacheAccessor.Read(Of Keyword)().
                FirstOrDefault(Function(k) k.KeywordValue IsNot Nothing AndAlso k.KeywordValue.Contains(strMarker))
            Return If(objKeyword Is Nothing, Guid.Empty, objKeyword.KeywordID)
        End Get
    End Property

    Public ReadOnly Property ContentsType As String
        Get
            Return Tpe
        End Get
    End Property

    Public ReadOnly Property ImportantNotesType As String
        Get
            Return Tpe2
        End Get
    End Property

    ''' <summary>
    ''' The job file keeps no filter, workflow, amendment or protection marks on external documents.
    ''' </summary>
    Public ReadOnly Property IsFiltered As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsWorkflow As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsAmendment As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsProtected As Boolean
        Get
            Return False
        End Get
    End Property

End Class

Partial Public Class UserGuidance

    Public ReadOnly Property User As String
        Get
            Return AddedBy
        End Get
    End Property

    ''' <summary>
    ''' Guidance notes hang under the guidance ID of the keyword or clause they were added to.
    ''' </summary>
    Public ReadOnly Property KeywordReferenceGuidanceUserGuid As String
        Get
            Return If(KeywordID.HasValue, Notation, String.Empty)
        End Get
    End Property

    Public ReadOnly Property CategoryMasterUserGuid As String
        Get
            Return If(EntityID.HasValue OrElse ClassificationItemID.HasValue, Notation, String.Empty)
        End Get
    End Property

End Class

Partial Public Class Contract

    ''' <summary>
    ''' A job file holds one contract row, which is the current one.
    ''' </summary>
    Public ReadOnly Property P_IsCurrent As Boolean?
        Get
            Return True
        End Get
    End Property

End Class

Partial Public Class JobDetails

    ''' <summary>
    ''' A job file holds one job details row (the Document row), which is the current one.
    ''' </summary>
    Public ReadOnly Property P_IsCurrent As Boolean?
        Get
            Return True
        End Get
    End Property

End Class

Partial Public Class Space

    ''' <summary>
    ''' The sort order for a new space: after the last one.
    ''' </summary>
    Public Function GetSpaceSortOrder() As Integer
        Dim lstOrders = ParentSpec.CacheAccessor.Read(Of Space)().Where(Function(s) s.SortOrder.HasValue AndAlso s.SpaceID <> Me.SpaceID).Select(Function(s) s.SortOrder.Value).ToList()
        Return If(lstOrders.Any(), lstOrders.Max() + 1, 0)
    End Function

End Class

Partial Public Class Classification

    ''' <summary>
    ''' The kind of a classification, from its name: the work-section classification (CAWS, Uniclass)
    ''' or NRM.
    ''' </summary>
    Public ReadOnly Property Type As ClassificationType
        Get
            Dim strName As String = If(ClassificationName, String.Empty).ToUpperInvariant()
            If strName.Contains("UNICLASS") OrElse strName.Contains("CAWS") Then Return ClassificationType.Uniclass
            If strName.Contains("NRM") Then Return ClassificationType.NRM2
            Return ClassificationType.Other
        End Get
    End Property

End Class

''' <summary>
''' The kind of a classification.
''' </summary>
Public Enum ClassificationType
    Other = 0
    Uniclass = 1
    NRM2 = 2
End Enum
