Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Manufacturer type, mapped to the Manufacturer table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Manufacturer")> _
<DataContract(IsReference:=True)> _
Partial Public Class Manufacturer
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Manufacturer object.
    ''' </summary>
    ''' <param name="manufacturerID">Initial value of the ManufacturerID property.</param>
    Public Shared Function CreateManufacturer(ByVal manufacturerID As Global.System.Guid) As Manufacturer
        ' The factory assigns only the key. Every other scalar stays Nothing. The keyword-link
        ' collection is created by the relationship manager the first time it is read. The new
        ' object is not attached to any context, so nothing is saved until a caller adds it to
        ' one.
        Dim newManufacturer As New Manufacturer
        ' Assigning through the property rather than the field keeps the change notifications in
        ' play, even for a brand-new object.
        newManufacturer.ManufacturerID = manufacturerID
        Return newManufacturer
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityKeyProperty:=True makes ManufacturerID the entity key. IsNullable:=False agrees with
    ''' its non-nullable Guid type. DataMember includes it in DataContract serialization.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ManufacturerID() As Global.System.Guid
        Get
            Return Me._ManufacturerID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Only a real change is reported. Entity Framework can refuse a change to a key
            ' property of an entity a context already tracks. Because of this guard, reassigning
            ' the Guid the entity already holds raises nothing, while a different Guid on a
            ' tracked entity can still be rejected inside ReportPropertyChanging.
            If (Me._ManufacturerID <> value) Then
                ' ReportPropertyChanging must run before the field is written and
                ' ReportPropertyChanged after it. The tracker captures the original value on the
                ' first call, so dropping or reordering either one breaks original-value tracking
                ' and the PropertyChanging/PropertyChanged events.
                Me.ReportPropertyChanging("ManufacturerID")
                Me._ManufacturerID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ManufacturerID")
            End If
        End Set
    End Property
    Private _ManufacturerID As Global.System.Guid

    ''' <summary>
    ''' QUAVOVEXPlusID is a nullable string outside the key. Nothing here checks its length or
    ''' format, so any string or Nothing is stored as given.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property QUAVOVEXPlusID() As Global.System.String
        Get
            Return Me._QUAVOVEXPlusID
        End Get
        Set(ByVal value As Global.System.String)
            ' Unlike the key setter, there is no equality test. Assigning the current value still
            ' raises both notifications and can mark the property modified for the next save.
            Me.ReportPropertyChanging("QUAVOVEXPlusID")
            ' The second argument True lets SetValidValue accept Nothing. With False, as in
            ' OptionKey's setter, a Nothing assignment would throw.
            Me._QUAVOVEXPlusID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("QUAVOVEXPlusID")
        End Set
    End Property
    Private _QUAVOVEXPlusID As Global.System.String

    ''' <summary>
    ''' RPSID is an Integer?, so Nothing (no value) is distinct from 0. Readers must test HasValue
    ''' before using Value.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property RPSID() As Global.System.Nullable(Of Integer)
        Get
            Return Me._RPSID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("RPSID")
            Me._RPSID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("RPSID")
        End Set
    End Property
    Private _RPSID As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' ManufacturerName is nullable, so a manufacturer can be saved with no name. Any requirement
    ''' for a name has to be enforced by callers.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ManufacturerName() As Global.System.String
        Get
            Return Me._ManufacturerName
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ManufacturerName")
            Me._ManufacturerName = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ManufacturerName")
        End Set
    End Property
    Private _ManufacturerName As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddressLine01() As Global.System.String
        Get
            Return Me._AddressLine01
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AddressLine01")
            Me._AddressLine01 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddressLine01")
        End Set
    End Property
    Private _AddressLine01 As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddressLine02() As Global.System.String
        Get
            Return Me._AddressLine02
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AddressLine02")
            Me._AddressLine02 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddressLine02")
        End Set
    End Property
    Private _AddressLine02 As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddressLine03() As Global.System.String
        Get
            Return Me._AddressLine03
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AddressLine03")
            Me._AddressLine03 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddressLine03")
        End Set
    End Property
    Private _AddressLine03 As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddressLine04() As Global.System.String
        Get
            Return Me._AddressLine04
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AddressLine04")
            Me._AddressLine04 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddressLine04")
        End Set
    End Property
    Private _AddressLine04 As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddressLine05() As Global.System.String
        Get
            Return Me._AddressLine05
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AddressLine05")
            Me._AddressLine05 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddressLine05")
        End Set
    End Property
    Private _AddressLine05 As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AddressLine06() As Global.System.String
        Get
            Return Me._AddressLine06
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AddressLine06")
            Me._AddressLine06 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AddressLine06")
        End Set
    End Property
    Private _AddressLine06 As Global.System.String

    ''' <summary>
    ''' PostCode, Telephone, Fax, Url and Email are plain text. No format validation happens on
    ''' assignment.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property PostCode() As Global.System.String
        Get
            Return Me._PostCode
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("PostCode")
            Me._PostCode = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("PostCode")
        End Set
    End Property
    Private _PostCode As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Telephone() As Global.System.String
        Get
            Return Me._Telephone
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Telephone")
            Me._Telephone = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Telephone")
        End Set
    End Property
    Private _Telephone As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Fax() As Global.System.String
        Get
            Return Me._Fax
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Fax")
            Me._Fax = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Fax")
        End Set
    End Property
    Private _Fax As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Url() As Global.System.String
        Get
            Return Me._Url
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Url")
            Me._Url = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Url")
        End Set
    End Property
    Private _Url As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Email() As Global.System.String
        Get
            Return Me._Email
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Email")
            Me._Email = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Email")
        End Set
    End Property
    Private _Email As Global.System.String

    ''' <summary>
    ''' ManufacturerType is a raw Integer? with no enum or range check in this class, so any Integer
    ''' or Nothing is accepted.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ManufacturerType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ManufacturerType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("ManufacturerType")
            Me._ManufacturerType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ManufacturerType")
        End Set
    End Property
    Private _ManufacturerType As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XmlIgnore and SoapIgnore keep the links out of XML and SOAP serialization. DataMember keeps
    ''' them in DataContract serialization, where IsReference on the class preserves shared object
    ''' references.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Manufacturer_LinkKeywordToManufacturer_FK1", "LinkKeywordToManufacturer")> _
    Public Property LinkKeywordToManufacturers() As EntityCollection(Of LinkKeywordToManufacturer)
        Get
            ' The collection holds LinkKeywordToManufacturer link entities, not Keyword objects.
            ' The qualified relationship name and role string must match the attribute above and
            ' the model, or the relationship manager cannot find the end. On a new manufacturer
            ' the call returns an empty collection rather than Nothing.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkKeywordToManufacturer)("Domain.Manufacturer_LinkKeywordToManufacturer_FK1", "LinkKeywordToManufacturer")
        End Get
        Set(ByVal value As EntityCollection(Of LinkKeywordToManufacturer))
            ' Assigning Nothing is ignored without error, so this setter cannot clear the
            ' relationship. Remove items from the collection instead.
            If Not value Is Nothing Then
                ' InitializeRelatedCollection attaches a supplied collection, which is how
                ' deserialization restores this property. It throws if the relationship's
                ' collection is already initialized, so ordinary code should add to the existing
                ' collection rather than assign a new one.
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkKeywordToManufacturer)("Domain.Manufacturer_LinkKeywordToManufacturer_FK1", "LinkKeywordToManufacturer", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
