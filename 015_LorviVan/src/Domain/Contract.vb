' Defines the Entity Framework entity for a contract, with a Guid key, two required strings and
' one collection of LinkEntityToContract objects. The factory must set all three scalars, because
' the string setters reject Nothing. Every setter reports the change to the tracker, and the
' collection lives in the RelationshipManager under its association name.
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Data.EntityClient
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' IsReference True lets a contract that is reached from several link objects serialize once and be
''' referenced after that.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Contract")> _
<DataContract(IsReference:=True)> _
Public Class Contract
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Contract object.
    ''' </summary>
    ''' <param name="contractID">Initial value of the ContractID property.</param>
    ''' <param name="contractNumber">Initial value of the ContractNumber property.</param>
    ''' <param name="contractName">Initial value of the ContractName property.</param>
    Public Shared Function CreateContract(ByVal contractID As Global.System.Guid, ByVal contractNumber As Global.System.String, ByVal contractName As Global.System.String) As Contract
        ' The factory assigns through the property setters, so a Nothing number or name passed
        ' here fails at once rather than at save time.
        Dim newContract As New Contract
        newContract.ContractID = contractID
        newContract.ContractNumber = contractNumber
        newContract.ContractName = contractName
        Return newContract
    End Function

#End Region

#Region " Primitive Properties "

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ContractID() As Global.System.Guid
        Get
            Return Me._ContractID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' As with the other keys, an unchanged value skips both notifications. A Guid.Empty
            ' argument on a new object does nothing.
            If (Me._ContractID <> value) Then
                Me.ReportPropertyChanging("ContractID")
                Me._ContractID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ContractID")
            End If
        End Set
    End Property
    Private _ContractID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property ContractNumber() As Global.System.String
        Get
            Return Me._ContractNumber
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ContractNumber")
            ' With the second argument False, SetValidValue throws a ConstraintException when the
            ' value is Nothing. ReportPropertyChanging has already run by then, but the field
            ' keeps its old value.
            Me._ContractNumber = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("ContractNumber")
        End Set
    End Property
    Private _ContractNumber As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property ContractName() As Global.System.String
        Get
            Return Me._ContractName
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ContractName")
            ' ContractName has the same rule as ContractNumber: Nothing is refused, while an empty
            ' string is accepted.
            Me._ContractName = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("ContractName")
        End Set
    End Property
    Private _ContractName As Global.System.String

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' Contracts reach entities only through LinkEntityToContract objects. There is no direct
    ''' collection of Entity on this class.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Contract_LinkEntityToContract_FK1", "LinkEntityToContract")> _
    Public Property LinkEntityToContracts() As EntityCollection(Of LinkEntityToContract)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkEntityToContract)("Domain.Contract_LinkEntityToContract_FK1", "LinkEntityToContract")
        End Get
        Set(ByVal value As EntityCollection(Of LinkEntityToContract))
            If Not value Is Nothing Then
                ' The Nothing guard keeps an empty serialized member from replacing the collection
                ' that the RelationshipManager already tracks.
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkEntityToContract)("Domain.Contract_LinkEntityToContract_FK1", "LinkEntityToContract", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
