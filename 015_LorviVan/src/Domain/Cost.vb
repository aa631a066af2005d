' Defines the Entity Framework entity for a cost record with a Guid key, a unit string and three
' nullable doubles. The factory sets only the key, so every other value starts as Nothing. Each
' setter reports the change to the tracker. Links to items are reached through LinkItemToCost
' objects in a RelationshipManager collection.
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Data.EntityClient
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' The attribute order differs from the other entities, which has no effect. IsReference True still
''' preserves shared references when this object is serialized.
''' </summary>
<Serializable()> _
<DataContract(IsReference:=True)> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Cost")> _
Public Class Cost
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Cost object.
    ''' </summary>
    ''' <param name="costID">Initial value of the CostID property.</param>
    Public Shared Function CreateCost(ByVal costID As Global.System.Guid) As Cost
        ' Only CostID is set, so Quantity, Unit, Rate and Cost1 read Nothing until they are
        ' assigned.
        Dim newCost As New Cost
        newCost.CostID = costID
        Return newCost
    End Function

#End Region

#Region " Primitive Properties "

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property CostID() As Global.System.Guid
        Get
            Return Me._CostID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' An unchanged key raises no notifications. Passing Guid.Empty to the factory leaves
            ' the new object untouched.
            If (Me._CostID <> value) Then
                Me.ReportPropertyChanging("CostID")
                Me._CostID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("CostID")
            End If
        End Set
    End Property
    Private _CostID As Global.System.Guid

    ''' <summary>
    ''' Quantity, Rate and Cost1 are stored independently. No code here computes one from the
    ''' others, so with Quantity 2 and Rate 5, Cost1 stays whatever was last assigned.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Quantity() As Global.System.Nullable(Of Double)
        Get
            Return Me._Quantity
        End Get
        Set(ByVal value As Global.System.Nullable(Of Double))
            Me.ReportPropertyChanging("Quantity")
            Me._Quantity = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Quantity")
        End Set
    End Property
    Private _Quantity As Global.System.Nullable(Of Double)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Unit() As Global.System.String
        Get
            Return Me._Unit
        End Get
        Set(ByVal value As Global.System.String)
            ' Unit accepts Nothing, because the second argument to SetValidValue is True.
            Me.ReportPropertyChanging("Unit")
            Me._Unit = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Unit")
        End Set
    End Property
    Private _Unit As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Rate() As Global.System.Nullable(Of Double)
        Get
            Return Me._Rate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Double))
            Me.ReportPropertyChanging("Rate")
            Me._Rate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Rate")
        End Set
    End Property
    Private _Rate As Global.System.Nullable(Of Double)

    ''' <summary>
    ''' The property is named Cost1 because a member cannot share its enclosing class's name. It
    ''' keeps the value it was given, with no rounding or range check, and only a non-finite double
    ''' would need handling by callers.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Cost1() As Global.System.Nullable(Of Double)
        Get
            Return Me._Cost1
        End Get
        Set(ByVal value As Global.System.Nullable(Of Double))
            Me.ReportPropertyChanging("Cost1")
            Me._Cost1 = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Cost1")
        End Set
    End Property
    Private _Cost1 As Global.System.Nullable(Of Double)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' Each LinkItemToCost in this collection joins this cost to an item through the association
    ''' Cost_LinkItemToCost_FK1.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Cost_LinkItemToCost_FK1", "LinkItemToCost")> _
    Public Property LinkItemToCosts() As EntityCollection(Of LinkItemToCost)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkItemToCost)("Domain.Cost_LinkItemToCost_FK1", "LinkItemToCost")
        End Get
        Set(ByVal value As EntityCollection(Of LinkItemToCost))
            ' A Nothing value is ignored, so deserializing a missing member leaves the tracked
            ' collection in place.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkItemToCost)("Domain.Cost_LinkItemToCost_FK1", "LinkItemToCost", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
