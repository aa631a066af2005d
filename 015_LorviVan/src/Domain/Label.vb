Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Label type, mapped to the Label table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Label")> _
<DataContract(IsReference:=True)> _
Partial Public Class Label
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Label object.
    ''' </summary>
    ''' <param name="labelID">Initial value of the LabelID property.</param>
    Public Shared Function CreateLabel(ByVal labelID As Global.System.Guid) As Label
        ' Only the key is set here, so every other column starts as Nothing until it is assigned,
        ' which the nullable mappings below allow.
        Dim newLabel As New Label
        newLabel.LabelID = labelID
        Return newLabel
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' LabelID is the entity key and is mapped as non-nullable, so the object context identifies
    ''' each Label by this Guid.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property LabelID() As Global.System.Guid
        Get
            Return Me._LabelID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The comparison means assigning the current value raises no change events, so the
            ' entity is not marked modified. Unlike the key, the other setters report a change on
            ' every assignment.
            If (Me._LabelID <> value) Then
                ' ReportPropertyChanging must come before the field is written so the change
                ' tracker can record the old value. For an entity already tracked by a context,
                ' the tracker rejects changes to a key property at this call.
                Me.ReportPropertyChanging("LabelID")
                Me._LabelID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("LabelID")
            End If
        End Set
    End Property
    Private _LabelID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Reason() As Global.System.String
        Get
            Return Me._Reason
        End Get
        Set(ByVal value As Global.System.String)
            ' No equality check is made, so setting Reason to the value it already holds still
            ' raises both change events.
            Me.ReportPropertyChanging("Reason")
            ' The second argument declares the column nullable, so Nothing is stored as given.
            ' Passing False would make SetValidValue throw on Nothing.
            Me._Reason = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Reason")
        End Set
    End Property
    Private _Reason As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property RIBAPlanOfWorkStage() As Global.System.String
        Get
            Return Me._RIBAPlanOfWorkStage
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("RIBAPlanOfWorkStage")
            ' This follows the same changing, assign, changed pattern as Reason, and Nothing is
            ' accepted.
            Me._RIBAPlanOfWorkStage = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("RIBAPlanOfWorkStage")
        End Set
    End Property
    Private _RIBAPlanOfWorkStage As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SnapshotLocation() As Global.System.String
        Get
            Return Me._SnapshotLocation
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("SnapshotLocation")
            ' SnapshotLocation is stored as given. Nothing is allowed, matching IsNullable:=True
            ' on its mapping.
            Me._SnapshotLocation = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("SnapshotLocation")
        End Set
    End Property
    Private _SnapshotLocation As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BodyXML() As Global.System.String
        Get
            Return Me._BodyXML
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("BodyXML")
            ' BodyXML is kept as a plain string. Nothing here parses or validates its content.
            Me._BodyXML = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("BodyXML")
        End Set
    End Property
    Private _BodyXML As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Prefix() As Global.System.String
        Get
            Return Me._Prefix
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Prefix")
            ' Prefix follows the same nullable string pattern, and its events fire on every
            ' assignment.
            Me._Prefix = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Prefix")
        End Set
    End Property
    Private _Prefix As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ForDocument() As Global.System.String
        Get
            Return Me._ForDocument
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ForDocument")
            ' ForDocument follows the same nullable string pattern.
            Me._ForDocument = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ForDocument")
        End Set
    End Property
    Private _ForDocument As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Label1() As Global.System.String
        Get
            Return Me._Label1
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Label1")
            ' Label1 is the property name and also the name reported to the change tracker, so it
            ' must match the conceptual model's property name.
            Me._Label1 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Label1")
        End Set
    End Property
    Private _Label1 As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedUserID() As Global.System.String
        Get
            Return Me._CreatedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CreatedUserID")
            ' CreatedUserID is a nullable string. Nothing is set automatically when a Label is
            ' created.
            Me._CreatedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CreatedUserID")
        End Set
    End Property
    Private _CreatedUserID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateCreated() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateCreated
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateCreated")
            ' The single-argument SetValidValue overload for a nullable value type passes the
            ' value through, so Nothing is kept as no date.
            Me._DateCreated = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateCreated")
        End Set
    End Property
    Private _DateCreated As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Size() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Size
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Size")
            ' Size uses the same nullable pass-through as DateCreated, so no range is checked on
            ' the integer.
            Me._Size = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Size")
        End Set
    End Property
    Private _Size As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XmlIgnore and SoapIgnore leave the collection out of XML and SOAP serialization, while
    ''' DataMember keeps it in the data contract. IsReference on the class lets repeated or cyclic
    ''' references be serialized as references.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Label_LinkLabelToEntity_FK1", "LinkLabelToEntity")> _
    Public Property LinkLabelToEntities() As EntityCollection(Of LinkLabelToEntity)
        Get
            ' No field backs this property. Each read asks the RelationshipManager for the
            ' collection tied to this relationship name and target role, so both strings must
            ' match the model's association exactly.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkLabelToEntity)("Domain.Label_LinkLabelToEntity_FK1", "LinkLabelToEntity")
        End Get
        Set(ByVal value As EntityCollection(Of LinkLabelToEntity))
            ' Assigning Nothing is ignored rather than clearing the relationship, so the existing
            ' related collection is left in place.
            If Not value Is Nothing Then
                ' A supplied collection is handed to the RelationshipManager to become this
                ' entity's end of the association, as happens when a data contract deserializer
                ' assigns the member.
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkLabelToEntity)("Domain.Label_LinkLabelToEntity_FK1", "LinkLabelToEntity", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
