' Defines the specification model's spec objects: two link records, one external document record
' and two entity kinds. The first link pairs an entity's GUID with a parent system's GUID, and the
' second pairs it with a report's GUID. The external document record holds string keys and an
' optional location. The two entity kinds differ only in the type they report. Every property
' setter writes its field and raises OnPropertyChanged with the property name and the prior value
' when its comparison finds a difference. Link properties resolve the stored GUIDs to live objects
' through ParentSpec.CacheAccessor, so ParentSpec must be set before they are read. Equals and
' GetHashCode compare only the ID fields, while EntityKey builds a type-qualified hash of the same
' IDs.
Imports System
Imports System.Data.SqlClient
Imports QUAVOVEXLogging.Logging

Imports QUAVOVEXSpecificationUtil.Utils

''' <summary>
''' Pairs an entity with its parent system as two GUIDs, not object references. The objects
''' themselves are looked up on demand from the spec's cache.
''' </summary>
Public Class EntityParentSystemLinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objEntityID As Guid
    Private m_objSystemID As Guid

    Public Property EntityID() As Guid
        Get
            Return m_objEntityID
        End Get
        Set(ByVal value As Guid)
            ' Guids compare by value, so assigning the current GUID again raises no change
            ' notification. This includes assigning Guid.Empty to a fresh instance.
            If value <> m_objEntityID Then
                Dim objOldGuid As Guid = m_objEntityID
                m_objEntityID = value
                OnPropertyChanged("EntityID", objOldGuid)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from debugger windows, so inspecting the object does not trigger a cache read.
    ''' Resolves EntityID through ParentSpec.CacheAccessor with the key that GetEntityKey(Of Entity)
    ''' derives from the GUID, so ParentSpec must already be set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property EntityLink() As Entity
        Get
            Return ParentSpec.CacheAccessor.Read(Of Entity)(GetEntityKey(Of Entity)(EntityID))
        End Get
    End Property

    Public Property SystemID() As Guid
        Get
            Return m_objSystemID
        End Get
        Set(ByVal value As Guid)
            If value <> m_objSystemID Then
                Dim objOldGuid As Guid = m_objSystemID
                m_objSystemID = value
                OnPropertyChanged("SystemID", objOldGuid)
            End If
        End Set
    End Property

    ''' <summary>
    ''' SystemID is read back as a plain Entity, not a SystemEntity, so callers that need the system
    ''' type must cast the result.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property SystemLink() As Entity
        Get
            Return ParentSpec.CacheAccessor.Read(Of Entity)(GetEntityKey(Of Entity)(SystemID))
        End Get
    End Property

    ''' <summary>
    ''' Backed by the inherited m_bIsExcluded field. Raises an IsExcluded notification, carrying the
    ''' old flag, only when the flag actually flips.
    ''' </summary>
    Public Overrides Property IsExcluded() As Boolean
        Get
            Return m_bIsExcluded
        End Get
        Set(ByVal value As Boolean)
            If Not m_bIsExcluded.Equals(value) Then
                Dim objOldValue As Boolean = m_bIsExcluded
                m_bIsExcluded = value
                OnPropertyChanged("IsExcluded", objOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ParentSpec is copied from the entity first, so EntityLink and SystemLink later resolve
    ''' against the same spec cache as the source entity. SystemID takes the parent system's
    ''' EntityID. Neither argument may be Nothing, because both are dereferenced.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Shared Function CreateEntityParentSystemLinkInfo(ByVal objEntity As Entity, ByVal objParentSystem As SystemEntity) As EntityParentSystemLinkInfo
        Dim objEntityParentSystemLinkInfo As New EntityParentSystemLinkInfo
        With objEntityParentSystemLinkInfo
            .ParentSpec = objEntity.ParentSpec
            .EntityID = objEntity.EntityID
            .SystemID = objParentSystem.EntityID
        End With

        Return objEntityParentSystemLinkInfo
    End Function

    ''' <summary>
    ''' Two links are equal when both GUIDs match, whatever their ParentSpec or IsExcluded values.
    ''' The exact-type check sends instances of any other type, including derived types, to the base
    ''' Equals. DirectCast cannot fail after that check.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If obj.GetType() IsNot Me.GetType Then
            Return MyBase.Equals(obj)
        End If

        Dim objLink As EntityParentSystemLinkInfo = DirectCast(obj, EntityParentSystemLinkInfo)
        ' Object.Equals boxes each Guid and compares by value. And evaluates both sides, which
        ' gives the same result as AndAlso here.
        Return Object.Equals(Me.EntityID, objLink.EntityID) And Object.Equals(Me.SystemID, objLink.SystemID)
    End Function

    ''' <summary>
    ''' Consistent with Equals, because equal links share both IDs. Xor is symmetric, so swapping
    ''' EntityID and SystemID gives the same hash, and a link whose two IDs are equal hashes to 0.
    ''' These cases are only collisions and never make the links equal.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Me.EntityID.GetHashCode Xor Me.SystemID.GetHashCode
    End Function


    ''' <summary>
    ''' Unlike GetHashCode, this keeps the ID order and includes the runtime type name, for example
    ''' "EntityParentSystemLinkInfo|{EntityID}|{SystemID}" hashed to an Integer. A report link with
    ''' the same two GUIDs therefore gets a different key, though as a 32-bit hash distinct links
    ''' can still collide.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            Return (Me.GetType().Name & "|" & Me.EntityID.ToString & "|" & Me.SystemID.ToString).GetHashCode
        End Get
    End Property
End Class

''' <summary>
''' Same pattern as EntityParentSystemLinkInfo, but links an entity to a report. The second GUID
''' resolves as a Report instead of an Entity.
''' </summary>
Public Class EntityReportLinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objEntityID As Guid
    Private m_objReportID As Guid

    Public Property EntityID() As Guid
        Get
            Return m_objEntityID
        End Get
        Set(ByVal value As Guid)
            If value <> m_objEntityID Then
                Dim objOldGuid As Guid = m_objEntityID
                m_objEntityID = value
                OnPropertyChanged("EntityID", objOldGuid)
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property EntityLink() As Entity
        Get
            Return ParentSpec.CacheAccessor.Read(Of Entity)(GetEntityKey(Of Entity)(EntityID))
        End Get
    End Property

    Public Property ReportID() As Guid
        Get
            Return m_objReportID
        End Get
        Set(ByVal value As Guid)
            If value <> m_objReportID Then
                Dim objOldGuid As Guid = m_objReportID
                m_objReportID = value
                OnPropertyChanged("ReportID", objOldGuid)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looked up with a Report-typed key, so ReportID must identify a report held in the spec
    ''' cache.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ReportLink() As Report
        Get
            Return ParentSpec.CacheAccessor.Read(Of Report)(GetEntityKey(Of Report)(ReportID))
        End Get
    End Property

    ''' <summary>
    ''' ReportID comes from the report's own ReportID, not from an EntityID. ParentSpec is taken
    ''' from the entity, so the report is resolved in the entity's spec.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Shared Function CreateEntityReportLinkInfo(ByVal objEntity As Entity, ByVal objReport As Report) As EntityReportLinkInfo
        Dim objEntityReportLinkInfo As New EntityReportLinkInfo
        With objEntityReportLinkInfo
            .ParentSpec = objEntity.ParentSpec
            .EntityID = objEntity.EntityID
            .ReportID = objReport.ReportID
        End With

        Return objEntityReportLinkInfo
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If obj.GetType() IsNot Me.GetType Then
            Return MyBase.Equals(obj)
        End If

        Dim objLink As EntityReportLinkInfo = DirectCast(obj, EntityReportLinkInfo)
        Return Object.Equals(Me.EntityID, objLink.EntityID) And Object.Equals(Me.ReportID, objLink.ReportID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.EntityID.GetHashCode Xor Me.ReportID.GetHashCode
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' Type-qualified like the parent-system link's key, so the two link kinds get
            ' different keys for the same GUID pair except by hash collision.
            Return (Me.GetType().Name & "|" & Me.EntityID.ToString & "|" & Me.ReportID.ToString).GetHashCode
        End Get
    End Property
End Class

''' <summary>
''' An Entity whose only distinct behaviour is returning enumEntityType.Execution from Type.
''' </summary>
Public Class ExecutionEntity
    Inherits Entity

    ''' <summary>
    ''' Attaches the new entity to objParent, gives it a fresh GUID and stamps CreatedDate with the
    ''' local time. Declared Overloads Shared, so calling CreateNewEntity through ExecutionEntity
    ''' returns this subtype.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Overloads Shared Function CreateNewEntity(ByVal objParent As QUAVOVEXSpecObject) As ExecutionEntity
        Dim objExecutionEntity As New ExecutionEntity(objParent)
        With objExecutionEntity
            .EntityID = Guid.NewGuid()
            .CreatedDate = DateTime.Now
        End With

        Return objExecutionEntity
    End Function

    Public Overrides ReadOnly Property Type() As enumEntityType
        Get
            Return enumEntityType.Execution
        End Get
    End Property

    Public Sub New(ByVal objParent As QUAVOVEXSpecObject)
        MyBase.New(objParent)
    End Sub

    Public Sub New()
        MyBase.new
    End Sub
End Class

''' <summary>
''' A spec object identified solely by ExternalDocumentID. It carries reference and link strings,
''' display text, a source-database number, the keys Tpe and Tpe2, grouping keys and an optional
''' location.
''' </summary>
Public Class ExternalDocument
    Inherits QUAVOVEXSpecObject

    Private m_objExternalDocumentID As Guid
    Private m_strReferenceID As String
    Private m_strLinkID As String
    Private m_strVisibleText As String
    Private m_intSourceDB As Short
    Private m_strTpe As String
    Private m_strTpe2 As String
    Private m_strGroupKey As String
    Private m_strSubGroupKey As String
    Private m_strWorkSectionKey As String
    Private m_strClauseKey As String
    ''' <summary>
    ''' Nullable, so Nothing (no location) stays distinct from 0.
    ''' </summary>
    Private m_intLocation As Integer?

    ''' <summary>
    ''' Minimal factory that sets only a new GUID and a VisibleText of one space; every other field
    ''' keeps its default. The field starts as Nothing and " " differs from it, so the setter raises
    ''' a VisibleText change.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Overloads Shared Function CreateNewExternalDocument(ByVal objParent As QUAVOVEXSpecObject) As ExternalDocument
        Dim objExternalDocument As New ExternalDocument
        objExternalDocument.ParentSpec = objParent
        objExternalDocument.ExternalDocumentID = Guid.NewGuid()
        objExternalDocument.VisibleText = " "
        Return objExternalDocument
    End Function

    ''' <summary>
    ''' Fills the reference, link, text, source number and three grouping keys, leaving Tpe, Tpe2,
    ''' ClauseKey and Location unset. Every assignment goes through its property, so each value that
    ''' differs from the field's default raises a change notification.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Overloads Shared Function CreateNewExternalDocument(ByVal objParent As QUAVOVEXSpecObject, ByVal strReferenceID As String, ByVal strLinkId As String, ByVal strVisibleText As String, _
        ByVal intSourceDB As Short, ByVal strGroupKey As String, ByVal strSubGroupKey As String, ByVal strWorkSectionKey As String) As ExternalDocument
        Dim objExternalDocument As New ExternalDocument
        With objExternalDocument
            .ParentSpec = objParent
            .ExternalDocumentID = Guid.NewGuid()
            .ReferenceID = strReferenceID
            .LinkID = strLinkId
            .VisibleText = strVisibleText
            .SourceDB = intSourceDB
            .GroupKey = strGroupKey
            .SubGroupKey = strSubGroupKey
            .WorkSectionKey = strWorkSectionKey
        End With

        Return objExternalDocument
    End Function

    Public Property ExternalDocumentID() As Guid
        Get
            Return m_objExternalDocumentID
        End Get
        Set(ByVal value As Guid)
            If value <> m_objExternalDocumentID Then
                Dim objOldGuid As Guid = m_objExternalDocumentID
                m_objExternalDocumentID = value
                OnPropertyChanged("ExternalDocumentId", objOldGuid)
            End If
        End Set
    End Property

    Public Property ReferenceID() As String
        Get
            Return m_strReferenceID
        End Get
        Set(ByVal value As String)
            ' VB's <> treats Nothing and "" as equal, as in every string setter below. Assigning
            ' "" to an unset field, or Nothing to an empty one, therefore neither stores the new
            ' value nor raises a change.
            If value <> m_strReferenceID Then
                Dim objOldValue As String = m_strReferenceID
                m_strReferenceID = value
                OnPropertyChanged("ReferenceID", objOldValue)
            End If
        End Set
    End Property


    Public Property LinkID() As String
        Get
            Return m_strLinkID
        End Get
        Set(ByVal value As String)
            If value <> m_strLinkID Then
                Dim objOldValue As String = m_strLinkID
                m_strLinkID = value
                OnPropertyChanged("LinkID", objOldValue)
            End If
        End Set
    End Property

    Public Property VisibleText() As String
        Get
            Return m_strVisibleText
        End Get
        Set(ByVal value As String)
            If value <> m_strVisibleText Then
                Dim objOldValue As String = m_strVisibleText
                m_strVisibleText = value
                OnPropertyChanged("VisibleText", objOldValue)
            End If
        End Set
    End Property

    Public Property SourceDB() As Short
        Get
            Return m_intSourceDB
        End Get
        Set(ByVal value As Short)
            If value <> m_intSourceDB Then
                Dim objOldShort As Short = m_intSourceDB
                m_intSourceDB = value
                OnPropertyChanged("SourceDB", objOldShort)
            End If
        End Set
    End Property

    Public Property Tpe() As String
        Get
            Return m_strTpe
        End Get
        Set(ByVal value As String)
            If value <> m_strTpe Then
                Dim objOldValue As String = m_strTpe
                m_strTpe = value
                OnPropertyChanged("Tpe", objOldValue)
            End If
        End Set
    End Property

    Public Property Tpe2() As String
        Get
            Return m_strTpe2
        End Get
        Set(ByVal value As String)
            If value <> m_strTpe2 Then
                Dim objOldValue As String = m_strTpe2
                m_strTpe2 = value
                OnPropertyChanged("Tpe2", objOldValue)
            End If
        End Set
    End Property

    Public Property GroupKey() As String
        Get
            Return m_strGroupKey
        End Get
        Set(ByVal value As String)
            If value <> m_strGroupKey Then
                Dim objOldValue As String = m_strGroupKey
                m_strGroupKey = value
                OnPropertyChanged("GroupKey", objOldValue)
            End If
        End Set
    End Property

    Public Property SubGroupKey() As String
        Get
            Return m_strSubGroupKey
        End Get
        Set(ByVal value As String)
            If value <> m_strSubGroupKey Then
                Dim objOldValue As String = m_strSubGroupKey
                m_strSubGroupKey = value
                OnPropertyChanged("SubGroupKey", objOldValue)
            End If
        End Set
    End Property

    Public Property WorkSectionKey() As String
        Get
            Return m_strWorkSectionKey
        End Get
        Set(ByVal value As String)
            If value <> m_strWorkSectionKey Then
                Dim objOldValue As String = m_strWorkSectionKey
                m_strWorkSectionKey = value
                OnPropertyChanged("WorkSectionKey", objOldValue)
            End If
        End Set
    End Property

    Public Property ClauseKey() As String
        Get
            Return m_strClauseKey
        End Get
        Set(ByVal value As String)
            If value <> m_strClauseKey Then
                Dim objOldValue As String = m_strClauseKey
                m_strClauseKey = value
                OnPropertyChanged("ClauseKey", objOldValue)
            End If
        End Set
    End Property

    Public Property Location() As Integer?
        Get
            Return m_intLocation
        End Get
        Set(ByVal value As Integer?)
            ' Uses Equals instead of <>, because <> on Integer? yields Nothing when either side is
            ' Nothing and If treats that as False. A change from Nothing to 5, or from 5 to
            ' Nothing, would then be missed. Nullable Equals returns True for two Nothings and
            ' compares the values otherwise.
            If Not m_intLocation.Equals(value) Then
                Dim objOldValue As Integer? = m_intLocation
                m_intLocation = value
                OnPropertyChanged("Location", objOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Joins the three grouping keys with underscores, so "A", "B" and "C" give "A_B_C".
    ''' String.Join writes Nothing entries as empty, so a missing SubGroupKey gives "A__C".
    ''' ClauseKey is not included.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public ReadOnly Property Notation() As String
        Get
            Return String.Join("_", {GroupKey, SubGroupKey, WorkSectionKey})
        End Get
    End Property


    ''' <summary>
    ''' Identity is ExternalDocumentID alone, so two documents with different text or keys but the
    ''' same GUID are equal.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If obj.GetType() IsNot Me.GetType Then
            Return MyBase.Equals(obj)
        End If

        Dim objEDoc As ExternalDocument = DirectCast(obj, ExternalDocument)
        Return Object.Equals(Me.ExternalDocumentID, objEDoc.ExternalDocumentID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.ExternalDocumentID.GetHashCode
    End Function

    ''' <summary>
    ''' Hashes "ExternalDocument|" followed by the GUID string. Because the type name is included,
    ''' this key differs from GetHashCode.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            Return (Me.GetType().Name & "|" & Me.ExternalDocumentID.ToString).GetHashCode
        End Get
    End Property
End Class

''' <summary>
''' Counterpart of ExecutionEntity that returns enumEntityType.Fabrication, with the same creation
''' and construction steps.
''' </summary>
Public Class FabricationEntity
    Inherits Entity

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Overloads Shared Function CreateNewEntity(ByVal objParent As QUAVOVEXSpecObject) As FabricationEntity
        Dim objFabricationEntity As New FabricationEntity(objParent)
        With objFabricationEntity
            .EntityID = Guid.NewGuid()
            .CreatedDate = DateTime.Now
        End With

        Return objFabricationEntity
    End Function

    Public Overrides ReadOnly Property Type() As enumEntityType
        Get
            Return enumEntityType.Fabrication
        End Get
    End Property

    Public Sub New(ByVal objParent As QUAVOVEXSpecObject)
        MyBase.new(objParent)
    End Sub

    Public Sub New()
        MyBase.new()
    End Sub
End Class
