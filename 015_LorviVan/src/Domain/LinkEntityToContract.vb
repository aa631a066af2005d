Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkEntityToContract type, mapped to the LinkEntityToContract table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkEntityToContract")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkEntityToContract
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkEntityToContract object.
    ''' </summary>
    ''' <param name="entityID">Initial value of the EntityID property.</param>
    ''' <param name="contractID">Initial value of the ContractID property.</param>
    Public Shared Function CreateLinkEntityToContract(ByVal entityID As Global.System.Guid, ByVal contractID As Global.System.Guid) As LinkEntityToContract
        ' Both key parts of the new link are set through the setters. AlternativeNum is left
        ' Nothing, and the Contract and Entity navigation properties stay empty until assigned.
        Dim newLinkEntityToContract As New LinkEntityToContract
        newLinkEntityToContract.EntityID = entityID
        newLinkEntityToContract.ContractID = contractID
        Return newLinkEntityToContract
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityID is one half of the two-part entity key, with ContractID. A link row is identified
    ''' only by this pair, so the same entity linked twice to the same contract yields one key.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property EntityID() As Global.System.Guid
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' An assignment equal to the current key returns without notifying. Only a genuine
            ' change reaches ReportPropertyChanging, since Entity Framework refuses key changes on
            ' tracked entities.
            If (Me._EntityID <> value) Then
                Me.ReportPropertyChanging("EntityID")
                ' SetValidValue passes a non-nullable Guid through unchanged. The write sits
                ' between the Changing and Changed reports so the tracker sees the old value
                ' before it is replaced.
                Me._EntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("EntityID")
            End If
        End Set
    End Property
    Private _EntityID As Global.System.Guid

    ''' <summary>
    ''' ContractID is the second key part, with the same equality guard and change reporting as
    ''' EntityID.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ContractID() As Global.System.Guid
        Get
            Return Me._ContractID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._ContractID <> value) Then
                Me.ReportPropertyChanging("ContractID")
                Me._ContractID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ContractID")
            End If
        End Set
    End Property
    Private _ContractID As Global.System.Guid

    ''' <summary>
    ''' AlternativeNum is a nullable integer column outside the key. IsNullable:=True lets Nothing
    ''' be stored.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AlternativeNum() As Global.System.Nullable(Of Integer)
        Get
            Return Me._AlternativeNum
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' With no equality check, the change tracker is notified on every assignment,
            ' including one that repeats the stored number.
            Me.ReportPropertyChanging("AlternativeNum")
            Me._AlternativeNum = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("AlternativeNum")
        End Set
    End Property
    Private _AlternativeNum As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' The related Contract is reached through the relationship
    ''' "Domain.Contract_LinkEntityToContract_FK1" with the target role "Contract". The string must
    ''' match the attribute's namespace and name joined by a dot. XML and SOAP serializers skip this
    ''' property, but DataContract serialization includes it.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Contract_LinkEntityToContract_FK1", "Contract")> _
    Public Property Contract() As Contract
        Get
            ' The getter returns Nothing when the contract has not been loaded or attached. Load
            ' on ContractReference brings it in.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Contract)("Domain.Contract_LinkEntityToContract_FK1", "Contract").Value
        End Get
        Set(ByVal value As Contract)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Contract)("Domain.Contract_LinkEntityToContract_FK1", "Contract").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The raw EntityReference for the contract can carry the related EntityKey without the
    ''' contract object itself.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ContractReference() As EntityReference(Of Contract)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Contract)("Domain.Contract_LinkEntityToContract_FK1", "Contract")
        End Get
        Set(ByVal value As EntityReference(Of Contract))
            ' A Nothing reference is skipped, leaving any existing relationship in place.
            ' Otherwise the reference is attached as the one for this relationship.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Contract)("Domain.Contract_LinkEntityToContract_FK1", "Contract", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the Entity end of the link, under "Domain.Entity_LinkEntityToContract_FK1" with role
    ''' "Entity". Assigning an Entity object here sets the relationship through the reference's
    ''' Value.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkEntityToContract_FK1", "Entity")> _
    Public Property Entity() As Entity
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToContract_FK1", "Entity").Value
        End Get
        Set(ByVal value As Entity)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToContract_FK1", "Entity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the reference object for the Entity end, with the same Nothing handling as
    ''' ContractReference.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property EntityReference() As EntityReference(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToContract_FK1", "Entity")
        End Get
        Set(ByVal value As EntityReference(Of Entity))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Entity)("Domain.Entity_LinkEntityToContract_FK1", "Entity", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
