Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.UserGuidance type, mapped to the UserGuidance table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="UserGuidance")> _
<DataContract(IsReference:=True)> _
Partial Public Class UserGuidance
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new UserGuidance object.
    ''' </summary>
    ''' <param name="userGuidanceID">Initial value of the UserGuidanceID property.</param>
    Public Shared Function CreateUserGuidance(ByVal userGuidanceID As Global.System.Guid) As UserGuidance
        ' Only UserGuidanceID is filled in; every other scalar starts as Nothing and all three
        ' references start empty. The object is not tracked until it is added to a context.
        Dim newUserGuidance As New UserGuidance
        newUserGuidance.UserGuidanceID = userGuidanceID
        Return newUserGuidance
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' This is the entity key of the guidance row; IsNullable:=False fits the non-nullable Guid,
    ''' unlike the nullable Guid columns that follow.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property UserGuidanceID() As Global.System.Guid
        Get
            Return Me._UserGuidanceID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The inequality check means assigning the current key raises no notifications. Any
            ' real change goes through ReportPropertyChanging, where the change tracker refuses
            ' key changes on an entity it already tracks.
            If (Me._UserGuidanceID <> value) Then
                Me.ReportPropertyChanging("UserGuidanceID")
                Me._UserGuidanceID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("UserGuidanceID")
            End If
        End Set
    End Property
    Private _UserGuidanceID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property EntityID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            ' EntityID, KeywordID and ClassificationItemID are nullable Guid columns that sit
            ' beside the Entity, Keyword and ClassificationItem navigation properties at the end
            ' of the class; the setter itself only stores the Guid and reports the change.
            Me.ReportPropertyChanging("EntityID")
            ' For Nullable(Of Guid), SetValidValue returns the value as is, so Nothing clears the
            ' column.
            Me._EntityID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("EntityID")
        End Set
    End Property
    Private _EntityID As Global.System.Nullable(Of Global.System.Guid)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property KeywordID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._KeywordID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("KeywordID")
            Me._KeywordID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("KeywordID")
        End Set
    End Property
    Private _KeywordID As Global.System.Nullable(Of Global.System.Guid)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ClassificationItemID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ClassificationItemID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            ' This follows the same pattern as EntityID: any Guid or Nothing is accepted, and no
            ' lookup checks that a matching ClassificationItem exists.
            Me.ReportPropertyChanging("ClassificationItemID")
            Me._ClassificationItemID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ClassificationItemID")
        End Set
    End Property
    Private _ClassificationItemID As Global.System.Nullable(Of Global.System.Guid)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Type() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Type
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Type accepts any integer or Nothing; no range or enum check is made here.
            Me.ReportPropertyChanging("Type")
            Me._Type = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Type")
        End Set
    End Property
    Private _Type As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ExternalURL() As Global.System.String
        Get
            Return Me._ExternalURL
        End Get
        Set(ByVal value As Global.System.String)
            ' The URL text is stored exactly as given, with no format check; Nothing is allowed
            ' because the column is nullable.
            Me.ReportPropertyChanging("ExternalURL")
            Me._ExternalURL = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ExternalURL")
        End Set
    End Property
    Private _ExternalURL As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BodyXml() As Global.System.String
        Get
            Return Me._BodyXml
        End Get
        Set(ByVal value As Global.System.String)
            ' The reported string must match this property's casing, BodyXml, exactly; it differs
            ' from the BodyXML spelling that Space uses for its column.
            Me.ReportPropertyChanging("BodyXml")
            Me._BodyXml = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("BodyXml")
        End Set
    End Property
    Private _BodyXml As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Priority() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Priority
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Priority takes any integer or Nothing; nothing here orders or bounds it.
            Me.ReportPropertyChanging("Priority")
            Me._Priority = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Priority")
        End Set
    End Property
    Private _Priority As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddedBy() As Global.System.String
        Get
            Return Me._AddedBy
        End Get
        Set(ByVal value As Global.System.String)
            ' AddedBy, DateAdded, UpdatedBy and DateUpdated are plain fields: none of these
            ' setters stamps the current user or time, so callers must assign them when a row is
            ' added or edited.
            Me.ReportPropertyChanging("AddedBy")
            Me._AddedBy = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddedBy")
        End Set
    End Property
    Private _AddedBy As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateAdded() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateAdded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            ' DateAdded is a Nullable(Of Date), so an unset value stays Nothing rather than taking
            ' a default date.
            Me.ReportPropertyChanging("DateAdded")
            Me._DateAdded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateAdded")
        End Set
    End Property
    Private _DateAdded As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Title() As Global.System.String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Title")
            Me._Title = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Title")
        End Set
    End Property
    Private _Title As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property [Private]() As Global.System.String
        Get
            Return Me._Private
        End Get
        Set(ByVal value As Global.System.String)
            ' The property name is bracketed because Private is a Visual Basic keyword, yet the
            ' string reported here and the field name drop the brackets, matching the mapped
            ' property name Private. The value is a String, not a Boolean.
            Me.ReportPropertyChanging("Private")
            Me._Private = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Private")
        End Set
    End Property
    Private _Private As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property UpdatedBy() As Global.System.String
        Get
            Return Me._UpdatedBy
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("UpdatedBy")
            Me._UpdatedBy = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("UpdatedBy")
        End Set
    End Property
    Private _UpdatedBy As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateUpdated() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateUpdated
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            ' As with the other scalars, the changing and changed reports fire on every set, so a
            ' tracked entity is marked modified even when the date is unchanged.
            Me.ReportPropertyChanging("DateUpdated")
            Me._DateUpdated = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateUpdated")
        End Set
    End Property
    Private _DateUpdated As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Important() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Important
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            ' Important is a Nullable(Of Boolean), so it has three states: True, False, and
            ' Nothing for not set.
            Me.ReportPropertyChanging("Important")
            Me._Important = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Important")
        End Set
    End Property
    Private _Important As Global.System.Nullable(Of Boolean)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddedByDID() As Global.System.String
        Get
            Return Me._AddedByDID
        End Get
        Set(ByVal value As Global.System.String)
            ' AddedByDID and UpdatedByDID are string columns separate from AddedBy and UpdatedBy;
            ' setting one never sets the other.
            Me.ReportPropertyChanging("AddedByDID")
            Me._AddedByDID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddedByDID")
        End Set
    End Property
    Private _AddedByDID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property UpdatedByDID() As Global.System.String
        Get
            Return Me._UpdatedByDID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("UpdatedByDID")
            Me._UpdatedByDID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("UpdatedByDID")
        End Set
    End Property
    Private _UpdatedByDID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Notation() As Global.System.String
        Get
            Return Me._Notation
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Notation")
            ' Notation is stored as free text, and the True argument allows Nothing.
            Me._Notation = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Notation")
        End Set
    End Property
    Private _Notation As Global.System.String

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' This is single-valued navigation: the guidance row points at one ClassificationItem at most,
    ''' through the ClassificationItem_UserGuidance_FK1 relationship. It is left out of XML and SOAP
    ''' output but kept for data contracts.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ClassificationItem_UserGuidance_FK1", "ClassificationItem")> _
    Public Property ClassificationItem() As ClassificationItem
        Get
            ' The getter unwraps the EntityReference held by the RelationshipManager and returns
            ' its Value. Value is Nothing when no ClassificationItem is attached to this
            ' reference, for instance when it has not been loaded.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_UserGuidance_FK1", "ClassificationItem").Value
        End Get
        Set(ByVal value As ClassificationItem)
            ' Setting Value adds or replaces the relationship held by the RelationshipManager, and
            ' assigning Nothing removes it.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_UserGuidance_FK1", "ClassificationItem").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This exposes the EntityReference itself, which carries Load and EntityKey;
    ''' BrowsableAttribute(False) hides it from property grids and designers.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ClassificationItemReference() As EntityReference(Of ClassificationItem)
        Get
            ' It uses the same relationship and role strings as ClassificationItem, so both
            ' properties read and write the same reference object.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_UserGuidance_FK1", "ClassificationItem")
        End Get
        Set(ByVal value As EntityReference(Of ClassificationItem))
            ' Nothing is ignored; a non-null reference is handed to InitializeRelatedReference, as
            ' when a deserializer restores it onto this entity.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_UserGuidance_FK1", "ClassificationItem", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_UserGuidance_FK1", "Entity")> _
    Public Property Entity() As Entity
        Get
            ' This is the same reference pattern as ClassificationItem, for the
            ' Entity_UserGuidance_FK1 relationship; Value is Nothing when no Entity is attached.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_UserGuidance_FK1", "Entity").Value
        End Get
        Set(ByVal value As Entity)
            ' Assigning Nothing drops the link to the Entity in the RelationshipManager; any other
            ' value replaces it.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_UserGuidance_FK1", "Entity").Value = value
        End Set
    End Property

    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property EntityReference() As EntityReference(Of Entity)
        Get
            ' This returns the reference object that Entity unwraps, so Load and EntityKey on it
            ' act on the same relationship.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_UserGuidance_FK1", "Entity")
        End Get
        Set(ByVal value As EntityReference(Of Entity))
            ' Assigning Nothing is skipped, so this setter can attach a reference but never clear
            ' one.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Entity)("Domain.Entity_UserGuidance_FK1", "Entity", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_UserGuidance_FK1", "Keyword")> _
    Public Property Keyword() As Keyword
        Get
            ' Reads the Keyword through Keyword_UserGuidance_FK1; Value is Nothing when no Keyword
            ' is attached.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_UserGuidance_FK1", "Keyword").Value
        End Get
        Set(ByVal value As Keyword)
            ' Setting Nothing removes the Keyword relationship; any other value replaces it.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_UserGuidance_FK1", "Keyword").Value = value
        End Set
    End Property

    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property KeywordReference() As EntityReference(Of Keyword)
        Get
            ' It shares the relationship name and role with Keyword, so changes made through
            ' either property are seen by the other.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_UserGuidance_FK1", "Keyword")
        End Get
        Set(ByVal value As EntityReference(Of Keyword))
            ' Only a non-null reference is initialized; Nothing leaves the current reference
            ' untouched.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Keyword)("Domain.Keyword_UserGuidance_FK1", "Keyword", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
