Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkLabelToEntity type, mapped to the LinkLabelToEntity table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkLabelToEntity")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkLabelToEntity
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkLabelToEntity object.
    ''' </summary>
    ''' <param name="entityID">Initial value of the EntityID property.</param>
    ''' <param name="labelID">Initial value of the LabelID property.</param>
    Public Shared Function CreateLinkLabelToEntity(ByVal entityID As Global.System.Guid, ByVal labelID As Global.System.Guid) As LinkLabelToEntity
        ' Only EntityID and LabelID are set here. Status, the dates, the text columns and the
        ' flags all start as Nothing and must be filled in afterwards if needed.
        Dim newLinkLabelToEntity As New LinkLabelToEntity
        newLinkLabelToEntity.EntityID = entityID
        ' The key setters ignore equal values, so a labelID of Guid.Empty leaves the default in
        ' place without raising notifications.
        newLinkLabelToEntity.LabelID = labelID
        Return newLinkLabelToEntity
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityID and LabelID form the composite key, giving one object per entity and label pair.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property EntityID() As Global.System.Guid
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The guard keeps same-value assignments out of change tracking. A real change on a
            ' tracked object that is not in the Added state is refused by the framework at
            ' ReportPropertyChanging.
            If (Me._EntityID <> value) Then
                Me.ReportPropertyChanging("EntityID")
                ' For a Guid, SetValidValue returns the value unchanged. It sits between the two
                ' notifications so the tracker records the old value first.
                Me._EntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("EntityID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Guid.Empty.
    ''' </summary>
    Private _EntityID As Global.System.Guid

    ''' <summary>
    ''' LabelID is the second key part and follows the same guarded pattern as EntityID.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property LabelID() As Global.System.Guid
        Get
            Return Me._LabelID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._LabelID <> value) Then
                Me.ReportPropertyChanging("LabelID")
                Me._LabelID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("LabelID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Guid.Empty.
    ''' </summary>
    Private _LabelID As Global.System.Guid

    ''' <summary>
    ''' Status is an optional Integer. This class gives its values no meaning and does not check
    ''' their range.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Status() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Status
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Both notifications fire on every assignment, including re-assigning the same Status,
            ' so the property is marked modified once the object is tracked.
            Me.ReportPropertyChanging("Status")
            Me._Status = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Status")
        End Set
    End Property
    Private _Status As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' LastModifiedDate and BodyLastModifiedDate are separate columns. Setting one never touches
    ''' the other, and nothing in this class updates either automatically.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            ' The Nullable(Of Date) is passed through as is, so Nothing stays Nothing.
            Me.ReportPropertyChanging("LastModifiedDate")
            Me._LastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModifiedDate")
        End Set
    End Property
    Private _LastModifiedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' Assigning BodyXml does not change this date, so a caller must set it explicitly.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BodyLastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._BodyLastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("BodyLastModifiedDate")
            Me._BodyLastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("BodyLastModifiedDate")
        End Set
    End Property
    Private _BodyLastModifiedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' This flag has three states: True, False or Nothing. When it is True, this class neither
    ''' removes nor hides the object.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsDeleted() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsDeleted
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            ' Like the other optional columns, this setter reports a change on every assignment.
            Me.ReportPropertyChanging("IsDeleted")
            Me._IsDeleted = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsDeleted")
        End Set
    End Property
    Private _IsDeleted As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' Number, Suffix and Title are free text. Each may be Nothing, and none of them is
    ''' length-checked by the setters here.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Number() As Global.System.String
        Get
            Return Me._Number
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Number")
            ' True lets SetValidValue accept Nothing; with False, a Nothing value would throw.
            Me._Number = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Number")
        End Set
    End Property
    Private _Number As Global.System.String

    ''' <summary>
    ''' Optional text, stored unchanged; Nothing is allowed.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Suffix() As Global.System.String
        Get
            Return Me._Suffix
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Suffix")
            Me._Suffix = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Suffix")
        End Set
    End Property
    Private _Suffix As Global.System.String

    ''' <summary>
    ''' Optional text, stored unchanged; Nothing is allowed.
    ''' </summary>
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

    ''' <summary>
    ''' This flag has three states. Nothing is distinct from False, so code reading it must handle
    ''' the unset case.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsNumberVisible() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsNumberVisible
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsNumberVisible")
            Me._IsNumberVisible = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsNumberVisible")
        End Set
    End Property
    Private _IsNumberVisible As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' This is stored as a string, not a Guid, so any text the caller supplies is kept without a
    ''' format check.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedUserID() As Global.System.String
        Get
            Return Me._LastModifiedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LastModifiedUserID")
            Me._LastModifiedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LastModifiedUserID")
        End Set
    End Property
    Private _LastModifiedUserID As Global.System.String

    ''' <summary>
    ''' The XML is held as plain text, and the setter does not parse or validate it.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BodyXml() As Global.System.String
        Get
            Return Me._BodyXml
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("BodyXml")
            ' Nothing is accepted, which clears the stored text.
            Me._BodyXml = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("BodyXml")
        End Set
    End Property
    Private _BodyXml As Global.System.String

    ''' <summary>
    ''' Another optional text column, stored exactly as assigned.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IdentifierTextValue() As Global.System.String
        Get
            Return Me._IdentifierTextValue
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("IdentifierTextValue")
            Me._IdentifierTextValue = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("IdentifierTextValue")
        End Set
    End Property
    Private _IdentifierTextValue As Global.System.String

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XML and SOAP serializers skip this property. Data-contract serialization includes it and
    ''' relies on IsReference:=True for shared references.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkLabelToEntity_FK1", "Entity")> _
    Public Property Entity() As Entity
        Get
            ' Returns Nothing when the related Entity is not loaded or not set. The relationship
            ' and role names must match the attribute above.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkLabelToEntity_FK1", "Entity").Value
        End Get
        Set(ByVal value As Entity)
            ' Nothing removes the association, while an Entity replaces the current one.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkLabelToEntity_FK1", "Entity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designers, this exposes the Entity reference object itself.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property EntityReference() As EntityReference(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkLabelToEntity_FK1", "Entity")
        End Get
        Set(ByVal value As EntityReference(Of Entity))
            ' Nothing is ignored, so a serializer that supplies no reference leaves the
            ' relationship as it was.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Entity)("Domain.Entity_LinkLabelToEntity_FK1", "Entity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern for the Label end of the link.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Label_LinkLabelToEntity_FK1", "Label")> _
    Public Property Label() As Label
        Get
            ' Returns Nothing if no Label is loaded or related.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Label)("Domain.Label_LinkLabelToEntity_FK1", "Label").Value
        End Get
        Set(ByVal value As Label)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Label)("Domain.Label_LinkLabelToEntity_FK1", "Label").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the Label reference object; it is hidden from property browsers.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property LabelReference() As EntityReference(Of Label)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Label)("Domain.Label_LinkLabelToEntity_FK1", "Label")
        End Get
        Set(ByVal value As EntityReference(Of Label))
            ' Only a non-null reference is handed to InitializeRelatedReference under the Label
            ' role.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Label)("Domain.Label_LinkLabelToEntity_FK1", "Label", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
