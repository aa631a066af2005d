Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.ValidateAction type, mapped to the ValidateAction table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="ValidateAction")> _
<DataContract(IsReference:=True)> _
Partial Public Class ValidateAction
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new ValidateAction object.
    ''' </summary>
    ''' <param name="validateActionID">Initial value of the ValidateActionID property.</param>
    Public Shared Function CreateValidateAction(ByVal validateActionID As Global.System.Guid) As ValidateAction
        ' Returns a detached ValidateAction with only its key set. Every other property stays
        ' Nothing until it is assigned. The context does not track the object, and it is not
        ' saved, until it is passed to emSpecification.AddToValidateActions or attached some other
        ' way.
        Dim newValidateAction As New ValidateAction
        newValidateAction.ValidateActionID = validateActionID
        Return newValidateAction
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' This is the entity key (EntityKeyProperty True, IsNullable False), so every stored
    ''' ValidateAction carries a Guid here. DataMember keeps it in data contract serialization, so
    ''' the identity survives a round trip.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ValidateActionID() As Global.System.Guid
        Get
            Return Me._ValidateActionID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' A change is reported only when the value really differs, so assigning the current
            ' key again raises no notification. The Entity Framework refuses a key change on an
            ' entity that is attached and not newly added, and this guard keeps a same-value
            ' assignment away from that check.
            If (Me._ValidateActionID <> value) Then
                ' ReportPropertyChanging has to run before the field is overwritten, so the change
                ' tracker can record the value being replaced. ReportPropertyChanged after the
                ' write completes the pair.
                Me.ReportPropertyChanging("ValidateActionID")
                ' For a non-nullable Guid, SetValidValue hands the value back unchanged; the field
                ' write itself is the effective step.
                Me._ValidateActionID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ValidateActionID")
            End If
        End Set
    End Property
    Private _ValidateActionID As Global.System.Guid

    ''' <summary>
    ''' Nullable Guid with no relationship declared for it in the model, so it is a plain value with
    ''' no navigation property and no model-level reference check.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ItemID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ItemID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            ' Unlike the key setter, there is no equality test, so every assignment raises the
            ' changing/changed pair, even one that repeats the current value.
            Me.ReportPropertyChanging("ItemID")
            Me._ItemID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ItemID")
        End Set
    End Property
    Private _ItemID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Like ItemID, this is a bare nullable Guid; the assembly-level relationship list declares no
    ''' association for it, so any lookup of what it points to is a separate query.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ParentEntityID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ParentEntityID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ParentEntityID")
            Me._ParentEntityID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ParentEntityID")
        End Set
    End Property
    Private _ParentEntityID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Another unassociated nullable Guid; it is paired with the notation string below, but nothing
    ''' in this class keeps the two consistent.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ParentSystemOrPrelimID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ParentSystemOrPrelimID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ParentSystemOrPrelimID")
            Me._ParentSystemOrPrelimID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ParentSystemOrPrelimID")
        End Set
    End Property
    Private _ParentSystemOrPrelimID As Global.System.Nullable(Of Global.System.Guid)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ParentSystemOrPrelimNotation() As Global.System.String
        Get
            Return Me._ParentSystemOrPrelimNotation
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ParentSystemOrPrelimNotation")
            ' The second argument True lets Nothing through. With False, SetValidValue would
            ' reject a Nothing string with a constraint error.
            Me._ParentSystemOrPrelimNotation = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ParentSystemOrPrelimNotation")
        End Set
    End Property
    Private _ParentSystemOrPrelimNotation As Global.System.String

    ''' <summary>
    ''' Nullable Guid with no declared association; no Keyword navigation property exists on this
    ''' class for it.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ParentKeywordID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ParentKeywordID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ParentKeywordID")
            Me._ParentKeywordID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ParentKeywordID")
        End Set
    End Property
    Private _ParentKeywordID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' This is the foreign-key value of ValidateGuidance_ValidateAction_FK1, which
    ''' emSpecification.vb declares as a foreign-key association with a ZeroOrOne guidance end.
    ''' Nothing therefore means the action has no guidance, and a Guid here identifies the
    ''' ValidateGuidance that the navigation property below refers to.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ValidateGuidanceID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ValidateGuidanceID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ValidateGuidanceID")
            Me._ValidateGuidanceID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ValidateGuidanceID")
        End Set
    End Property
    Private _ValidateGuidanceID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Nothing in this class fills DateCreated or DateLastModified, and no setter here touches
    ''' them, so callers have to stamp both.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateCreated() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateCreated
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateCreated")
            Me._DateCreated = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateCreated")
        End Set
    End Property
    Private _DateCreated As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateLastModified() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateLastModified
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateLastModified")
            Me._DateLastModified = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateLastModified")
        End Set
    End Property
    Private _DateLastModified As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' Stored as a nullable integer code with no meaning defined here. Readers must allow for
    ''' Nothing as well as any integer.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ActionStatus() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ActionStatus
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("ActionStatus")
            Me._ActionStatus = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ActionStatus")
        End Set
    End Property
    Private _ActionStatus As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AdditionalInfo() As Global.System.String
        Get
            Return Me._AdditionalInfo
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AdditionalInfo")
            Me._AdditionalInfo = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AdditionalInfo")
        End Set
    End Property
    Private _AdditionalInfo As Global.System.String

    ''' <summary>
    ''' Nullable Boolean with three states: True, False and Nothing. A plain If test on it must deal
    ''' with the Nothing case.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsParked() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsParked
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsParked")
            Me._IsParked = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsParked")
        End Set
    End Property
    Private _IsParked As Global.System.Nullable(Of Boolean)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XmlIgnore and SoapIgnore drop this property from XML and SOAP serialization, while
    ''' DataMember keeps it for data contract serialization. The class-level IsReference:=True lets
    ''' the cycle from action to guidance to ValidateActions serialize by reference instead of
    ''' recursing.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ValidateGuidance_ValidateAction_FK1", "ValidateGuidance")> _
    Public Property ValidateGuidance() As ValidateGuidance
        Get
            ' Reads the Value of the ZeroOrOne end "ValidateGuidance" of the FK1 relationship.
            ' Because the emSpecification constructor turns lazy loading off, this returns Nothing
            ' until the guidance has been brought in by Include, ValidateGuidanceReference.Load,
            ' or by already being tracked in the same context.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ValidateGuidance)("Domain.ValidateGuidance_ValidateAction_FK1", "ValidateGuidance").Value
        End Get
        Set(ByVal value As ValidateGuidance)
            ' Assigning a ValidateGuidance links this action to it, and assigning Nothing removes
            ' the link. It uses the same relationship and role names as the getter.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ValidateGuidance)("Domain.ValidateGuidance_ValidateAction_FK1", "ValidateGuidance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Browsable False keeps the reference object out of designers and property grids. It gives
    ''' access to Load, IsLoaded and the EntityKey of the related guidance.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ValidateGuidanceReference() As EntityReference(Of ValidateGuidance)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ValidateGuidance)("Domain.ValidateGuidance_ValidateAction_FK1", "ValidateGuidance")
        End Get
        Set(ByVal value As EntityReference(Of ValidateGuidance))
            ' A Nothing value is ignored, so a serializer that sets this to null leaves the
            ' existing reference in place. Otherwise InitializeRelatedReference binds the supplied
            ' reference to this entity's relationship manager.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of ValidateGuidance)("Domain.ValidateGuidance_ValidateAction_FK1", "ValidateGuidance", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
