Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Space type, mapped to the Space table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Space")> _
<DataContract(IsReference:=True)> _
Partial Public Class Space
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Space object.
    ''' </summary>
    ''' <param name="spaceID">Initial value of the SpaceID property.</param>
    Public Shared Function CreateSpace(ByVal spaceID As Global.System.Guid) As Space
        ' Only SpaceID is set; SortOrder, Title, IfcGUID and BodyXML stay Nothing until assigned,
        ' and the new Space is detached from any context.
        Dim newSpace As New Space
        newSpace.SpaceID = spaceID
        Return newSpace
    End Function

#End Region

#Region " Primitive Properties "

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property SpaceID() As Global.System.Guid
        Get
            Return Me._SpaceID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Re-assigning the current key skips notification, so a tracked Space whose key is set
            ' to the same value is not rejected by the change tracker.
            If (Me._SpaceID <> value) Then
                Me.ReportPropertyChanging("SpaceID")
                Me._SpaceID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("SpaceID")
            End If
        End Set
    End Property
    Private _SpaceID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SortOrder() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SortOrder
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' SortOrder is a nullable integer, so clearing it to Nothing is allowed. The
            ' notification pair fires on every assignment, so a tracked Space is marked modified
            ' even when the number is unchanged.
            Me.ReportPropertyChanging("SortOrder")
            Me._SortOrder = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SortOrder")
        End Set
    End Property
    Private _SortOrder As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Title() As Global.System.String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Title")
            ' True as the second argument lets Title be Nothing; with False, SetValidValue would
            ' throw for a missing value.
            Me._Title = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Title")
        End Set
    End Property
    Private _Title As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IfcGUID() As Global.System.String
        Get
            Return Me._IfcGUID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("IfcGUID")
            ' IfcGUID is held as plain text, not as a Guid, so SetValidValue makes no format check
            ' on it beyond allowing Nothing.
            Me._IfcGUID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("IfcGUID")
        End Set
    End Property
    Private _IfcGUID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BodyXML() As Global.System.String
        Get
            Return Me._BodyXML
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("BodyXML")
            ' This setter neither parses nor validates the XML, so malformed text is stored
            ' exactly as given.
            Me._BodyXML = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("BodyXML")
        End Set
    End Property
    Private _BodyXML As Global.System.String

#End Region

#Region " Navigation Properties "

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Space_LinkItemToCost_FK1", "LinkItemToCost")> _
    Public Property LinkItemToCosts() As EntityCollection(Of LinkItemToCost)
        Get
            ' Each read returns the RelationshipManager's collection for the
            ' Space_LinkItemToCost_FK1 relationship, with LinkItemToCost as the target role.
            ' Adding or removing items changes which cost links point at this Space.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkItemToCost)("Domain.Space_LinkItemToCost_FK1", "LinkItemToCost")
        End Get
        Set(ByVal value As EntityCollection(Of LinkItemToCost))
            ' A Nothing value leaves the existing collection in place; only a real collection is
            ' handed to InitializeRelatedCollection.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkItemToCost)("Domain.Space_LinkItemToCost_FK1", "LinkItemToCost", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
