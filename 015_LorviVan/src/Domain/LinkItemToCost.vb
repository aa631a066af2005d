Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkItemToCost type, mapped to the LinkItemToCost table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkItemToCost")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkItemToCost
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkItemToCost object.
    ''' </summary>
    ''' <param name="linkItemToCostID">Initial value of the LinkItemToCostID property.</param>
    ''' <param name="costID">Initial value of the CostID property.</param>
    Public Shared Function CreateLinkItemToCost(ByVal linkItemToCostID As Global.System.Guid, ByVal costID As Global.System.Guid) As LinkItemToCost
        ' The factory sets both key properties through their setters. The Cost navigation property
        ' stays unset.
        Dim newLinkItemToCost As New LinkItemToCost
        newLinkItemToCost.LinkItemToCostID = linkItemToCostID
        newLinkItemToCost.CostID = costID
        Return newLinkItemToCost
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' LinkItemToCostID and CostID together form the entity key. An object is identified only when
    ''' both are set, and the same pair means the same entity in a context.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property LinkItemToCostID() As Global.System.Guid
        Get
            Return Me._LinkItemToCostID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Assigning the current value raises no notifications. A different value is reported
            ' around the write, because the tracker refuses key changes on attached entities.
            If (Me._LinkItemToCostID <> value) Then
                Me.ReportPropertyChanging("LinkItemToCostID")
                Me._LinkItemToCostID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("LinkItemToCostID")
            End If
        End Set
    End Property
    Private _LinkItemToCostID As Global.System.Guid

    ''' <summary>
    ''' CostID is the second key part. Besides serving in the key, it is the column on which the
    ''' Cost relationship below is modelled.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property CostID() As Global.System.Guid
        Get
            Return Me._CostID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' This uses the same guard as LinkItemToCostID, so only an actual change to the cost
            ' identifier is reported.
            If (Me._CostID <> value) Then
                Me.ReportPropertyChanging("CostID")
                Me._CostID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("CostID")
            End If
        End Set
    End Property
    Private _CostID As Global.System.Guid

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' The related Cost is reached through "Domain.Cost_LinkItemToCost_FK1" with the target role
    ''' "Cost". That name joins the attribute's namespace and relationship name with a dot and must
    ''' match the model. XML and SOAP serialization do not follow it.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Cost_LinkItemToCost_FK1", "Cost")> _
    Public Property Cost() As Cost
        Get
            ' Nothing is returned when the Cost is not loaded or attached. Load on CostReference
            ' fetches it.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Cost)("Domain.Cost_LinkItemToCost_FK1", "Cost").Value
        End Get
        Set(ByVal value As Cost)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Cost)("Domain.Cost_LinkItemToCost_FK1", "Cost").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This exposes the EntityReference for the cost, which can carry its key without the Cost
    ''' object. It is marked as a data member so DataContract serialization keeps the relationship.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property CostReference() As EntityReference(Of Cost)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Cost)("Domain.Cost_LinkItemToCost_FK1", "Cost")
        End Get
        Set(ByVal value As EntityReference(Of Cost))
            ' A Nothing value is skipped rather than clearing the link. A non-null reference is
            ' attached through InitializeRelatedReference, the framework's hook for restoring
            ' deserialized references.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Cost)("Domain.Cost_LinkItemToCost_FK1", "Cost", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
