Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkKeywordToManufacturer type, mapped to the LinkKeywordToManufacturer table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkKeywordToManufacturer")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkKeywordToManufacturer
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkKeywordToManufacturer object.
    ''' </summary>
    ''' <param name="keywordID">Initial value of the KeywordID property.</param>
    ''' <param name="manufacturerID">Initial value of the ManufacturerID property.</param>
    Public Shared Function CreateLinkKeywordToManufacturer(ByVal keywordID As Global.System.Guid, ByVal manufacturerID As Global.System.Guid) As LinkKeywordToManufacturer
        ' Only the two key values are set here, so ProductReference, Registration and
        ' QUAVOVEXPlusProductXml start as Nothing.
        Dim newLinkKeywordToManufacturer As New LinkKeywordToManufacturer
        newLinkKeywordToManufacturer.KeywordID = keywordID
        ' If manufacturerID is Guid.Empty, the setter's guard sees no change. The field keeps its
        ' default Guid.Empty and no notification fires.
        newLinkKeywordToManufacturer.ManufacturerID = manufacturerID
        Return newLinkKeywordToManufacturer
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' KeywordID and ManufacturerID form the composite key, so one object stands for one keyword
    ''' and manufacturer pair.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property KeywordID() As Global.System.Guid
        Get
            Return Me._KeywordID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Skipping equal values keeps a same-value assignment away from
            ' ReportPropertyChanging. That call is where the framework rejects key edits on
            ' tracked objects that are not newly added.
            If (Me._KeywordID <> value) Then
                Me.ReportPropertyChanging("KeywordID")
                ' The order is fixed: changing is reported first, then the field is written, then
                ' changed is reported, so the tracker sees both the old and the new value.
                Me._KeywordID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("KeywordID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Guid.Empty until the factory or a caller assigns it.
    ''' </summary>
    Private _KeywordID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ManufacturerID() As Global.System.Guid
        Get
            Return Me._ManufacturerID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._ManufacturerID <> value) Then
                Me.ReportPropertyChanging("ManufacturerID")
                Me._ManufacturerID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ManufacturerID")
            End If
        End Set
    End Property
    Private _ManufacturerID As Global.System.Guid

    ''' <summary>
    ''' This is an optional string, and Nothing is a valid stored value.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ProductReference() As Global.System.String
        Get
            Return Me._ProductReference
        End Get
        Set(ByVal value As Global.System.String)
            ' There is no equality guard, so any assignment, even of the same text, marks this
            ' property modified once the object is tracked.
            Me.ReportPropertyChanging("ProductReference")
            ' True marks the value as nullable, so SetValidValue passes Nothing through instead of
            ' throwing.
            Me._ProductReference = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ProductReference")
        End Set
    End Property
    Private _ProductReference As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Registration() As Global.System.String
        Get
            Return Me._Registration
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Registration")
            Me._Registration = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Registration")
        End Set
    End Property
    Private _Registration As Global.System.String

    ''' <summary>
    ''' The XML is held as plain text. The setter neither parses nor checks it, so malformed XML is
    ''' stored as given.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property QUAVOVEXPlusProductXml() As Global.System.String
        Get
            Return Me._QUAVOVEXPlusProductXml
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("QUAVOVEXPlusProductXml")
            Me._QUAVOVEXPlusProductXml = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("QUAVOVEXPlusProductXml")
        End Set
    End Property
    Private _QUAVOVEXPlusProductXml As Global.System.String

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XML and SOAP serializers skip this property, but data contracts carry it. The class's
    ''' IsReference setting handles shared or cyclic references.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_LinkKeywordToManufacturer_FK1", "Keyword")> _
    Public Property Keyword() As Keyword
        Get
            ' Returns Nothing if the Keyword is not loaded or the link has none. The relationship
            ' and role strings must match the attribute above.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToManufacturer_FK1", "Keyword").Value
        End Get
        Set(ByVal value As Keyword)
            ' Setting Nothing removes the association, while setting a Keyword replaces the
            ' current one.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToManufacturer_FK1", "Keyword").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from property browsers, this property hands out the reference object so callers can
    ''' work with it directly, such as loading it on demand.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property KeywordReference() As EntityReference(Of Keyword)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToManufacturer_FK1", "Keyword")
        End Get
        Set(ByVal value As EntityReference(Of Keyword))
            ' A Nothing value is ignored rather than clearing the relationship, so deserializing a
            ' missing reference leaves the current one untouched.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Keyword)("Domain.Keyword_LinkKeywordToManufacturer_FK1", "Keyword", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The second association follows the same pattern, pointing to Manufacturer.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Manufacturer_LinkKeywordToManufacturer_FK1", "Manufacturer")> _
    Public Property Manufacturer() As Manufacturer
        Get
            ' Yields Nothing when no Manufacturer is loaded or related.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Manufacturer)("Domain.Manufacturer_LinkKeywordToManufacturer_FK1", "Manufacturer").Value
        End Get
        Set(ByVal value As Manufacturer)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Manufacturer)("Domain.Manufacturer_LinkKeywordToManufacturer_FK1", "Manufacturer").Value = value
        End Set
    End Property

    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ManufacturerReference() As EntityReference(Of Manufacturer)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Manufacturer)("Domain.Manufacturer_LinkKeywordToManufacturer_FK1", "Manufacturer")
        End Get
        Set(ByVal value As EntityReference(Of Manufacturer))
            ' Only non-null references are initialized. InitializeRelatedReference ties the given
            ' reference to this object's relationship manager under the Manufacturer role.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Manufacturer)("Domain.Manufacturer_LinkKeywordToManufacturer_FK1", "Manufacturer", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
