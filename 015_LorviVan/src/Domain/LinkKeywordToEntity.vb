Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkKeywordToEntity type, mapped to the LinkKeywordToEntity table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkKeywordToEntity")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkKeywordToEntity
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkKeywordToEntity object.
    ''' </summary>
    ''' <param name="parentKeywordID">Initial value of the ParentKeywordID property.</param>
    ''' <param name="childEntityID">Initial value of the ChildEntityID property.</param>
    Public Shared Function CreateLinkKeywordToEntity(ByVal parentKeywordID As Global.System.Guid, ByVal childEntityID As Global.System.Guid) As LinkKeywordToEntity
        ' The new object is not attached to any context, and both key fields start at Guid.Empty.
        ' The assignments below therefore go through the key setters rather than writing the
        ' fields directly.
        Dim newLinkKeywordToEntity As New LinkKeywordToEntity
        ' The key setters skip equal values. Passing Guid.Empty for either argument leaves that
        ' field at its default and raises no change notification, yet the object still ends up
        ' with Guid.Empty as that key.
        newLinkKeywordToEntity.ParentKeywordID = parentKeywordID
        newLinkKeywordToEntity.ChildEntityID = childEntityID
        Return newLinkKeywordToEntity
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' ParentKeywordID and ChildEntityID together form the composite entity key, so the pair
    ''' identifies one link object.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ParentKeywordID() As Global.System.Guid
        Get
            Return Me._ParentKeywordID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The equality guard makes re-assigning the current key a no-op, so change tracking
            ' only hears about real key changes. The framework refuses key changes on tracked
            ' objects that are not in the Added state.
            If (Me._ParentKeywordID <> value) Then
                Me.ReportPropertyChanging("ParentKeywordID")
                ' ReportPropertyChanging must run before the field write and ReportPropertyChanged
                ' after it, so the tracker can capture the old value first. For a Guid,
                ' SetValidValue returns the value unchanged.
                Me._ParentKeywordID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ParentKeywordID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field for the first key part; it holds Guid.Empty until set.
    ''' </summary>
    Private _ParentKeywordID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ChildEntityID() As Global.System.Guid
        Get
            Return Me._ChildEntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._ChildEntityID <> value) Then
                Me.ReportPropertyChanging("ChildEntityID")
                Me._ChildEntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ChildEntityID")
            End If
        End Set
    End Property
    Private _ChildEntityID As Global.System.Guid

    ''' <summary>
    ''' Because the type is nullable, Excluded has three states: True, False, or Nothing when no
    ''' value has been stored.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Excluded() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Excluded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            ' Unlike the key setters there is no equality check, so assigning the same value still
            ' raises both notifications and marks the property modified on a tracked object.
            Me.ReportPropertyChanging("Excluded")
            Me._Excluded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Excluded")
        End Set
    End Property
    Private _Excluded As Global.System.Nullable(Of Boolean)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LinkTitle() As Global.System.String
        Get
            Return Me._LinkTitle
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LinkTitle")
            ' The True argument lets SetValidValue accept Nothing, which matches IsNullable:=True
            ' above. With False, a Nothing title would throw.
            Me._LinkTitle = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LinkTitle")
        End Set
    End Property
    Private _LinkTitle As Global.System.String

    ''' <summary>
    ''' SortOrder is stored as given. Nothing here sorts by it or checks its range, and Nothing is
    ''' allowed.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SortOrder() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SortOrder
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("SortOrder")
            Me._SortOrder = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SortOrder")
        End Set
    End Property
    Private _SortOrder As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XML and SOAP serializers skip this property, but data-contract serialization includes it.
    ''' IsReference:=True on the class keeps shared and cyclic references intact.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkKeywordToEntity_FK1", "Entity")> _
    Public Property Entity() As Entity
        Get
            ' The getter reads through the relationship manager by relationship and role name, and
            ' both strings must match the attribute above. It yields Nothing when the related
            ' Entity is not loaded or not set.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkKeywordToEntity_FK1", "Entity").Value
        End Get
        Set(ByVal value As Entity)
            ' Assigning Nothing removes the association, while assigning an Entity replaces
            ' whatever was on this end.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkKeywordToEntity_FK1", "Entity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This property is hidden from designers and exposes the reference object itself, for example
    ''' to load it or inspect its key without going through Value.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property EntityReference() As EntityReference(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkKeywordToEntity_FK1", "Entity")
        End Get
        Set(ByVal value As EntityReference(Of Entity))
            ' A Nothing value is ignored, so a serializer that supplies no reference leaves the
            ' existing one in place. A non-null reference is wired into this object's relationship
            ' manager.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Entity)("Domain.Entity_LinkKeywordToEntity_FK1", "Entity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as Entity, for the Keyword end of the link.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_LinkKeywordToEntity_FK1", "Keyword")> _
    Public Property Keyword() As Keyword
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToEntity_FK1", "Keyword").Value
        End Get
        Set(ByVal value As Keyword)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToEntity_FK1", "Keyword").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Gives access to the Keyword reference object; like EntityReference, it is hidden from
    ''' property browsers.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property KeywordReference() As EntityReference(Of Keyword)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToEntity_FK1", "Keyword")
        End Get
        Set(ByVal value As EntityReference(Of Keyword))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToEntity_FK1", "Keyword", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
