' Defines an Entity Framework entity for a classification item that can be tracked by an object
' context and serialized through WCF data contracts. The factory sets only the key, and the other
' scalar fields keep their field initializers until they are assigned. Each scalar setter wraps
' its write in ReportPropertyChanging and ReportPropertyChanged so the change tracker can record
' the old and new values. The navigation properties hold no state of their own. They read and
' write through the RelationshipManager, keyed by association name and target role, so both ends
' of a relationship stay in step with the context.
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Data.EntityClient
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' EdmEntityType ties this class to the conceptual type Domain.ClassificationItem. DataContract
''' with IsReference set to True makes the serializer write each instance once and refer back to it
''' after that, so the parent and child links between items do not recurse without end.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="ClassificationItem")> _
<DataContract(IsReference:=True)> _
Public Class ClassificationItem
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new ClassificationItem object.
    ''' </summary>
    ''' <param name="classificationItemID">Initial value of the ClassificationItemID property.</param>
    Public Shared Function CreateClassificationItem(ByVal classificationItemID As Global.System.Guid) As ClassificationItem
        ' Only the key is set here, so a new item starts with DescriptionStatus -1, Type 0,
        ' Excluded False and every other scalar Nothing.
        Dim newClassificationItem As New ClassificationItem
        newClassificationItem.ClassificationItemID = classificationItemID
        Return newClassificationItem
    End Function

#End Region

#Region " Primitive Properties "

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ClassificationItemID() As Global.System.Guid
        Get
            Return Me._ClassificationItemID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The key setter compares first, so assigning the current key raises no change
            ' notifications. With a default-constructed object, passing Guid.Empty leaves the
            ' setter as a no-op.
            If (Me._ClassificationItemID <> value) Then
                Me.ReportPropertyChanging("ClassificationItemID")
                ' For a non-nullable Guid, SetValidValue returns the value as given. The Changing
                ' and Changed calls must bracket the assignment so the tracker captures the value
                ' from before the write.
                Me._ClassificationItemID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ClassificationItemID")
            End If
        End Set
    End Property
    Private _ClassificationItemID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Title() As Global.System.String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As Global.System.String)
            ' Unlike the key, this setter has no equality check, so assigning the same string
            ' still raises both notifications.
            Me.ReportPropertyChanging("Title")
            ' The second argument True lets Nothing through. A Title of Nothing is stored as is
            ' rather than rejected.
            Me._Title = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Title")
        End Set
    End Property
    Private _Title As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Notation() As Global.System.String
        Get
            Return Me._Notation
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Notation")
            Me._Notation = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Notation")
        End Set
    End Property
    Private _Notation As Global.System.String

    ''' <summary>
    ''' GuidanceID is stored as a string, not a Guid. Any comparison with Guid keys elsewhere needs
    ''' a conversion.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property GuidanceID() As Global.System.String
        Get
            Return Me._GuidanceID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("GuidanceID")
            Me._GuidanceID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("GuidanceID")
        End Set
    End Property
    Private _GuidanceID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Description() As Global.System.String
        Get
            Return Me._Description
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Description")
            Me._Description = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Description")
        End Set
    End Property
    Private _Description As Global.System.String

    ''' <summary>
    ''' The entity model allows Nothing here, but a new instance starts at -1 because of the field
    ''' initializer below.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DescriptionStatus() As Global.System.Nullable(Of Integer)
        Get
            Return Me._DescriptionStatus
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("DescriptionStatus")
            Me._DescriptionStatus = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DescriptionStatus")
        End Set
    End Property
    ''' <summary>
    ''' The initializer runs at construction. An instance built by the factory or by New therefore
    ''' reads -1 until it is assigned, even though the column is nullable.
    ''' </summary>
    Private _DescriptionStatus As Global.System.Nullable(Of Integer) = -1

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Type() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Type
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Type")
            Me._Type = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Type")
        End Set
    End Property
    ''' <summary>
    ''' Type starts at 0 rather than Nothing for the same reason, so code that tests HasValue sees
    ''' True on a fresh object.
    ''' </summary>
    Private _Type As Global.System.Nullable(Of Integer) = 0

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Excluded() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Excluded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("Excluded")
            Me._Excluded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Excluded")
        End Set
    End Property
    ''' <summary>
    ''' A fresh item reads False, not Nothing. Setting it to Nothing explicitly is still allowed,
    ''' because SetValidValue accepts nullable values.
    ''' </summary>
    Private _Excluded As Global.System.Nullable(Of Boolean) = False

    ''' <summary>
    ''' CheckedOutDate, CheckedOutUserID and CheckedOutMachine are three independent nullable
    ''' values. Nothing in this class sets or clears them together, so callers must keep them
    ''' consistent.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._CheckedOutDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("CheckedOutDate")
            Me._CheckedOutDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CheckedOutDate")
        End Set
    End Property
    Private _CheckedOutDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutUserID() As Global.System.String
        Get
            Return Me._CheckedOutUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CheckedOutUserID")
            Me._CheckedOutUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CheckedOutUserID")
        End Set
    End Property
    Private _CheckedOutUserID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutMachine() As Global.System.String
        Get
            Return Me._CheckedOutMachine
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CheckedOutMachine")
            Me._CheckedOutMachine = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CheckedOutMachine")
        End Set
    End Property
    Private _CheckedOutMachine As Global.System.String

    ''' <summary>
    ''' SourceClassificationItemID is a plain nullable Guid scalar. No navigation property in this
    ''' class resolves it, and it is separate from the association behind ParentClassificationItem.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SourceClassificationItemID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._SourceClassificationItemID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("SourceClassificationItemID")
            Me._SourceClassificationItemID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SourceClassificationItemID")
        End Set
    End Property
    Private _SourceClassificationItemID As Global.System.Nullable(Of Global.System.Guid)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._CreatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("CreatedDate")
            Me._CreatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CreatedDate")
        End Set
    End Property
    Private _CreatedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' This date and LastOMValidatedDate below are independent nullable timestamps. This class
    ''' never assigns them itself.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastQUAVOVEXValidatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastQUAVOVEXValidatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastQUAVOVEXValidatedDate")
            Me._LastQUAVOVEXValidatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastQUAVOVEXValidatedDate")
        End Set
    End Property
    Private _LastQUAVOVEXValidatedDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastOMValidatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastOMValidatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastOMValidatedDate")
            Me._LastOMValidatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastOMValidatedDate")
        End Set
    End Property
    Private _LastOMValidatedDate As Global.System.Nullable(Of Date)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XmlIgnore and SoapIgnore keep the XML and SOAP serializers from walking the object graph,
    ''' while DataMember still includes the property in data-contract serialization. The getter
    ''' returns the related Classification, or Nothing when none is attached or it has not been
    ''' loaded.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Classification_ClassificationItem_FK1", "Classification")> _
    Public Property Classification() As Classification
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Classification)("Domain.Classification_ClassificationItem_FK1", "Classification").Value
        End Get
        Set(ByVal value As Classification)
            ' Assigning Value changes the relationship in the RelationshipManager, and Entity
            ' Framework fixes up the opposite end in the context. Assigning Nothing removes the
            ' link.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Classification)("Domain.Classification_ClassificationItem_FK1", "Classification").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The EntityReference exposes Load and EntityKey for the Classification link. Browsable False
    ''' hides it from designers and property grids.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ClassificationReference() As EntityReference(Of Classification)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Classification)("Domain.Classification_ClassificationItem_FK1", "Classification")
        End Get
        Set(ByVal value As EntityReference(Of Classification))
            ' A Nothing value is ignored, so a serializer writing an empty member cannot wipe out
            ' the existing reference. InitializeRelatedReference attaches a reference that was
            ' built outside this object, such as one produced during deserialization.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Classification)("Domain.Classification_ClassificationItem_FK1", "Classification", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ChildClassificationItems and ParentClassificationItem use the same self-association,
    ''' ClassificationItem_ClassificationItem_FK1. This property reads the ClassificationItem1 role,
    ''' the many end. Adding item X here makes this item X's ParentClassificationItem after fix-up.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ClassificationItem_ClassificationItem_FK1", "ClassificationItem1")> _
    Public Property ChildClassificationItems() As EntityCollection(Of ClassificationItem)
        Get
            ' The collection is owned by the RelationshipManager, so repeated gets return the same
            ' tracked collection rather than a new list.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of ClassificationItem)("Domain.ClassificationItem_ClassificationItem_FK1", "ClassificationItem1")
        End Get
        Set(ByVal value As EntityCollection(Of ClassificationItem))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of ClassificationItem)("Domain.ClassificationItem_ClassificationItem_FK1", "ClassificationItem1", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the single end of the self-association. The role name ClassificationItem, not
    ''' ClassificationItem1, is what separates it from ChildClassificationItems, so swapping the
    ''' role strings would reverse parent and child.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ClassificationItem_ClassificationItem_FK1", "ClassificationItem")> _
    Public Property ParentClassificationItem() As ClassificationItem
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_ClassificationItem_FK1", "ClassificationItem").Value
        End Get
        Set(ByVal value As ClassificationItem)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_ClassificationItem_FK1", "ClassificationItem").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This reference uses the same association and role as ParentClassificationItem, giving access
    ''' to Load and EntityKey for the parent link.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ParentClassificationItemReference() As EntityReference(Of ClassificationItem)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_ClassificationItem_FK1", "ClassificationItem")
        End Get
        Set(ByVal value As EntityReference(Of ClassificationItem))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_ClassificationItem_FK1", "ClassificationItem", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Entities and LinkEntityToClassificationItem below both yield collections of Entity, but
    ''' through different associations. They are distinct sets, and adding to one does not add to
    ''' the other.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ClassificationItem_Entity_FK1", "Entity")> _
    Public Property Entities() As EntityCollection(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Entity)("Domain.ClassificationItem_Entity_FK1", "Entity")
        End Get
        Set(ByVal value As EntityCollection(Of Entity))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Entity)("Domain.ClassificationItem_Entity_FK1", "Entity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each UserGuidance in this collection is linked through ClassificationItem_UserGuidance_FK1.
    ''' The Nothing guard below works as it does for the other collections.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ClassificationItem_UserGuidance_FK1", "UserGuidance")> _
    Public Property UserGuidances() As EntityCollection(Of UserGuidance)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of UserGuidance)("Domain.ClassificationItem_UserGuidance_FK1", "UserGuidance")
        End Get
        Set(ByVal value As EntityCollection(Of UserGuidance))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of UserGuidance)("Domain.ClassificationItem_UserGuidance_FK1", "UserGuidance", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This collection comes from the association LinkEntityToClassificationItem, not from
    ''' ClassificationItem_Entity_FK1 behind Entities, so the two must not be used interchangeably.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkEntityToClassificationItem", "Entity")> _
    Public Property LinkEntityToClassificationItem() As EntityCollection(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Entity)("Domain.LinkEntityToClassificationItem", "Entity")
        End Get
        Set(ByVal value As EntityCollection(Of Entity))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Entity)("Domain.LinkEntityToClassificationItem", "Entity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links to source documents go through the LinkClassificationItemToSourceDocument entity, not
    ''' straight to a document type. Callers reach the documents by way of each link object.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "FK_LinkClassificationItemToSourceDocument_0", "LinkClassificationItemToSourceDocument")> _
    Public Property LinkClassificationItemToSourceDocuments() As EntityCollection(Of LinkClassificationItemToSourceDocument)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkClassificationItemToSourceDocument)("Domain.FK_LinkClassificationItemToSourceDocument_0", "LinkClassificationItemToSourceDocument")
        End Get
        Set(ByVal value As EntityCollection(Of LinkClassificationItemToSourceDocument))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkClassificationItemToSourceDocument)("Domain.FK_LinkClassificationItemToSourceDocument_0", "LinkClassificationItemToSourceDocument", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
