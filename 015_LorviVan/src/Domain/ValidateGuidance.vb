Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.ValidateGuidance type, mapped to the ValidateGuidance table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="ValidateGuidance")> _
<DataContract(IsReference:=True)> _
Partial Public Class ValidateGuidance
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new ValidateGuidance object.
    ''' </summary>
    ''' <param name="validateGuidanceID">Initial value of the ValidateGuidanceID property.</param>
    Public Shared Function CreateValidateGuidance(ByVal validateGuidanceID As Global.System.Guid) As ValidateGuidance
        ' Builds a detached ValidateGuidance that holds only its key. Its ValidateActions
        ' collection starts empty, and the object is saved only after it is added through
        ' emSpecification.AddToValidateGuidances.
        Dim newValidateGuidance As New ValidateGuidance
        newValidateGuidance.ValidateGuidanceID = validateGuidanceID
        Return newValidateGuidance
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' This is the entity key, and every ValidateAction.ValidateGuidanceID that points at this
    ''' guidance holds this same Guid.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ValidateGuidanceID() As Global.System.Guid
        Get
            Return Me._ValidateGuidanceID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The equality guard skips notifications when the same key is assigned again, which
            ' keeps a repeated assignment on an attached entity from hitting the Entity
            ' Framework's refusal of key changes.
            If (Me._ValidateGuidanceID <> value) Then
                Me.ReportPropertyChanging("ValidateGuidanceID")
                Me._ValidateGuidanceID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ValidateGuidanceID")
            End If
        End Set
    End Property
    Private _ValidateGuidanceID As Global.System.Guid

    ''' <summary>
    ''' SourceItemID and DocumentItemID are nullable Guids with no relationship declared, so the
    ''' model enforces nothing about what they refer to.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SourceItemID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._SourceItemID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("SourceItemID")
            Me._SourceItemID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SourceItemID")
        End Set
    End Property
    Private _SourceItemID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Because there is no navigation property for this value, a caller that needs the document has
    ''' to query for it by this Guid.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DocumentItemID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._DocumentItemID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("DocumentItemID")
            Me._DocumentItemID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DocumentItemID")
        End Set
    End Property
    Private _DocumentItemID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Nullable integer code whose values are not defined in this class. Nothing is a possible
    ''' value and has to be handled by readers.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ValidateFlagType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ValidateFlagType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("ValidateFlagType")
            Me._ValidateFlagType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ValidateFlagType")
        End Set
    End Property
    Private _ValidateFlagType As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' Same pattern as ValidateFlagType: a nullable integer, passed through SetValidValue
    ''' unchanged.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property TechnicalChangeType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._TechnicalChangeType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("TechnicalChangeType")
            Me._TechnicalChangeType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("TechnicalChangeType")
        End Set
    End Property
    Private _TechnicalChangeType As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' True as the second argument means Nothing is accepted; an empty title and a missing title
    ''' are therefore distinct stored values.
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
    ''' The XML is held as an ordinary string. Nothing here parses or checks it, so whatever text is
    ''' assigned is stored unchanged.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property GuidanceXML() As Global.System.String
        Get
            Return Me._GuidanceXML
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("GuidanceXML")
            Me._GuidanceXML = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("GuidanceXML")
        End Set
    End Property
    Private _GuidanceXML As Global.System.String

    ''' <summary>
    ''' AuthorID and EditorID are free strings that allow Nothing, and no relationship ties them to
    ''' the Users set.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AuthorID() As Global.System.String
        Get
            Return Me._AuthorID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AuthorID")
            Me._AuthorID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AuthorID")
        End Set
    End Property
    Private _AuthorID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property EditorID() As Global.System.String
        Get
            Return Me._EditorID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("EditorID")
            Me._EditorID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("EditorID")
        End Set
    End Property
    Private _EditorID As Global.System.String

    ''' <summary>
    ''' Assigning other properties does not update this date, so code that edits a guidance has to
    ''' set it itself.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastModifiedDate")
            Me._LastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModifiedDate")
        End Set
    End Property
    Private _LastModifiedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' Holds a Guid of the same type as the ValidatePolling key, but no association is declared
    ''' between the two types. There is no navigation property and no model check, so finding the
    ''' polling means querying ValidatePollings for this value.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ValidatePollingID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ValidatePollingID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ValidatePollingID")
            Me._ValidatePollingID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ValidatePollingID")
        End Set
    End Property
    Private _ValidatePollingID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Unassociated nullable Guid; every assignment reports a change, even an unchanged one.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property UpdateID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._UpdateID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("UpdateID")
            Me._UpdateID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("UpdateID")
        End Set
    End Property
    Private _UpdateID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Nullable integer code; its values are not interpreted in this class.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SourceType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SourceType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("SourceType")
            Me._SourceType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SourceType")
        End Set
    End Property
    Private _SourceType As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' This is the Many end of ValidateGuidance_ValidateAction_FK1, the inverse of
    ''' ValidateAction.ValidateGuidance. XmlIgnore and SoapIgnore leave it out of XML and SOAP
    ''' output, while data contract serialization still includes it.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ValidateGuidance_ValidateAction_FK1", "ValidateAction")> _
    Public Property ValidateActions() As EntityCollection(Of ValidateAction)
        Get
            ' Returns the relationship manager's collection for the "ValidateAction" role. With
            ' lazy loading off it holds only actions already loaded or tracked, so a Count of zero
            ' does not prove the store has none. Adding to or removing from it changes the links,
            ' which are saved on SaveChanges.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of ValidateAction)("Domain.ValidateGuidance_ValidateAction_FK1", "ValidateAction")
        End Get
        Set(ByVal value As EntityCollection(Of ValidateAction))
            ' Serializers call this setter. A Nothing value is skipped so the existing collection
            ' is kept, and otherwise InitializeRelatedCollection binds the supplied collection to
            ' this entity.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of ValidateAction)("Domain.ValidateGuidance_ValidateAction_FK1", "ValidateAction", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
