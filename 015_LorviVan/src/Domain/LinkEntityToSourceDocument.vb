Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkEntityToSourceDocument type, mapped to the LinkEntityToSourceDocument table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkEntityToSourceDocument")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkEntityToSourceDocument
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkEntityToSourceDocument object.
    ''' </summary>
    ''' <param name="entityID">Initial value of the EntityID property.</param>
    ''' <param name="sourceID">Initial value of the SourceID property.</param>
    Public Shared Function CreateLinkEntityToSourceDocument(ByVal entityID As Global.System.Guid, ByVal sourceID As Global.System.Guid) As LinkEntityToSourceDocument
        ' Both key parts are assigned. ParentEntityID, Level and both navigation properties remain
        ' unset until a caller fills them.
        Dim newLinkEntityToSourceDocument As New LinkEntityToSourceDocument
        newLinkEntityToSourceDocument.EntityID = entityID
        newLinkEntityToSourceDocument.SourceID = sourceID
        Return newLinkEntityToSourceDocument
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityID is the first half of the composite key, with SourceID. The same entity and source
    ''' document pair always maps to a single link row.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property EntityID() As Global.System.Guid
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' A same-value assignment returns silently. Only a real change goes through
            ' ReportPropertyChanging, SetValidValue and ReportPropertyChanged, because key changes
            ' on a tracked entity are refused.
            If (Me._EntityID <> value) Then
                Me.ReportPropertyChanging("EntityID")
                Me._EntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("EntityID")
            End If
        End Set
    End Property
    Private _EntityID As Global.System.Guid

    ''' <summary>
    ''' SourceID is the second key part, with the same equality guard.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property SourceID() As Global.System.Guid
        Get
            Return Me._SourceID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._SourceID <> value) Then
                Me.ReportPropertyChanging("SourceID")
                Me._SourceID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("SourceID")
            End If
        End Set
    End Property
    Private _SourceID As Global.System.Guid

    ''' <summary>
    ''' ParentEntityID is a nullable Guid column outside the key, stored as a plain value. Changing
    ''' it does not touch the Entity navigation property below.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ParentEntityID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ParentEntityID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            ' Every assignment is reported, whether or not the Guid differs from the stored one.
            Me.ReportPropertyChanging("ParentEntityID")
            Me._ParentEntityID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ParentEntityID")
        End Set
    End Property
    Private _ParentEntityID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Level is a nullable integer column with no range check in this code. Any Integer or Nothing
    ''' is stored as given.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Level() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Level
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' As with the other non-key columns, change reporting happens on every set.
            Me.ReportPropertyChanging("Level")
            Me._Level = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Level")
        End Set
    End Property
    Private _Level As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' The related Entity is reached through "Domain.Entity_LinkEntityToSourceDocument_FK1" with
    ''' role "Entity". The string must match the attribute's namespace and name joined by a dot. XML
    ''' and SOAP serializers skip this property.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkEntityToSourceDocument_FK1", "Entity")> _
    Public Property Entity() As Entity
        Get
            ' The getter yields Nothing if the entity is not loaded. Load on EntityReference
            ' fetches it.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSourceDocument_FK1", "Entity").Value
        End Get
        Set(ByVal value As Entity)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSourceDocument_FK1", "Entity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the EntityReference for the Entity end, holding its key even when it is unloaded. It
    ''' is serialized as a data member.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property EntityReference() As EntityReference(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSourceDocument_FK1", "Entity")
        End Get
        Set(ByVal value As EntityReference(Of Entity))
            ' A Nothing value is ignored. Otherwise the reference is attached through
            ' InitializeRelatedReference.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSourceDocument_FK1", "Entity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the SourceDocument end, under "Domain.SourceDocument_LinkEntityToSourceDocument_FK1"
    ''' with role "SourceDocument". Assigning a document here changes which one this link refers to.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "SourceDocument_LinkEntityToSourceDocument_FK1", "SourceDocument")> _
    Public Property SourceDocument() As SourceDocument
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkEntityToSourceDocument_FK1", "SourceDocument").Value
        End Get
        Set(ByVal value As SourceDocument)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkEntityToSourceDocument_FK1", "SourceDocument").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the reference object for the source document, usable for Load or for reading the
    ''' related key.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property SourceDocumentReference() As EntityReference(Of SourceDocument)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkEntityToSourceDocument_FK1", "SourceDocument")
        End Get
        Set(ByVal value As EntityReference(Of SourceDocument))
            ' Passing Nothing leaves the current reference untouched. A real reference is
            ' installed for this relationship.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkEntityToSourceDocument_FK1", "SourceDocument", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
