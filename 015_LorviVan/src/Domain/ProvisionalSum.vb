Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.ProvisionalSum type, mapped to the ProvisionalSum table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="ProvisionalSum")> _
<DataContract(IsReference:=True)> _
Partial Public Class ProvisionalSum
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new ProvisionalSum object.
    ''' </summary>
    ''' <param name="provisionalSumID">Initial value of the ProvisionalSumID property.</param>
    Public Shared Function CreateProvisionalSum(ByVal provisionalSumID As Global.System.Guid) As ProvisionalSum
        ' A provisional sum carries only its key as scalar data. Everything else about it is
        ' reached through Keywords.
        Dim newProvisionalSum As New ProvisionalSum
        newProvisionalSum.ProvisionalSumID = provisionalSumID
        Return newProvisionalSum
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' The key Guid is non-nullable, and the factory is the usual place it is set.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ProvisionalSumID() As Global.System.Guid
        Get
            Return Me._ProvisionalSumID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' An unchanged Guid is not reported, so a tracked entity can have its key reassigned
            ' to the same value without error.
            If (Me._ProvisionalSumID <> value) Then
                Me.ReportPropertyChanging("ProvisionalSumID")
                Me._ProvisionalSumID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ProvisionalSumID")
            End If
        End Set
    End Property
    Private _ProvisionalSumID As Global.System.Guid

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' Keywords reaches Keyword entities directly through the LinkKeywordToProvisionalSum
    ''' association, with no link entity in between. This differs from Manufacturer, which exposes
    ''' LinkKeywordToManufacturer objects instead.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkKeywordToProvisionalSum", "Keyword")> _
    Public Property Keywords() As EntityCollection(Of Keyword)
        Get
            ' "Keyword" is the role of the far end. Adding or removing items in this collection
            ' changes the association, which the context then saves along with the entities.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Keyword)("Domain.LinkKeywordToProvisionalSum", "Keyword")
        End Get
        Set(ByVal value As EntityCollection(Of Keyword))
            ' A Nothing assignment is ignored. Only a non-Nothing collection is handed to
            ' InitializeRelatedCollection, which throws if one is already set up.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Keyword)("Domain.LinkKeywordToProvisionalSum", "Keyword", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
