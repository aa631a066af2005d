Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.DrawingAndDocument type, mapped to the DrawingAndDocument table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="DrawingAndDocument")> _
<DataContract(IsReference:=True)> _
Partial Public Class DrawingAndDocument
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new DrawingAndDocument object.
    ''' </summary>
    ''' <param name="documentID">Initial value of the DocumentID property.</param>
    Public Shared Function CreateDrawingAndDocument(ByVal documentID As Global.System.Guid) As DrawingAndDocument
        Dim newDrawingAndDocument As New DrawingAndDocument
        newDrawingAndDocument.DocumentID = documentID
        Return newDrawingAndDocument
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' DataMember puts the key into DataContract serialization. Because the class is marked
    ''' IsReference, a DrawingAndDocument reached twice in one object graph is written once and
    ''' referenced after that.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property DocumentID() As Global.System.Guid
        Get
            Return Me._DocumentID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Assigning the Guid already held does nothing and raises no notifications. Only a
            ' real change of key goes through the tracking calls, and an ObjectContext refuses key
            ' changes on an entity it already tracks.
            If (Me._DocumentID <> value) Then
                Me.ReportPropertyChanging("DocumentID")
                ' The Changing and Changed calls bracket the assignment, so change tracking sees
                ' the old value before it is replaced and the new value after.
                Me._DocumentID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("DocumentID")
            End If
        End Set
    End Property
    Private _DocumentID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Reference() As Global.System.String
        Get
            Return Me._Reference
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Reference")
            ' Passing True marks the value as nullable, so Nothing is stored as is. There is no
            ' equality check here, unlike the key setter, so assigning the current text still
            ' raises both notifications.
            Me._Reference = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Reference")
        End Set
    End Property
    Private _Reference As Global.System.String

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

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Type() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Type
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Type")
            ' Nullable(Of Integer) lets Type stay Nothing, and SetValidValue passes the value
            ' through unchanged. For example, assigning 3 stores 3, and assigning Nothing clears
            ' it.
            Me._Type = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Type")
        End Set
    End Property
    Private _Type As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Location() As Global.System.String
        Get
            Return Me._Location
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Location")
            Me._Location = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Location")
        End Set
    End Property
    Private _Location As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Purpose() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Purpose
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Purpose")
            Me._Purpose = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Purpose")
        End Set
    End Property
    Private _Purpose As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XmlIgnore and SoapIgnore keep the keyword collection out of XML and SOAP output, while
    ''' DataMember still includes it in DataContract serialization.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkKeywordToDrawingAndDocument", "Keyword")> _
    Public Property Keywords() As EntityCollection(Of Keyword)
        Get
            ' The collection is obtained from the relationship manager for the
            ' LinkKeywordToDrawingAndDocument association, not from a field of this class. Adding
            ' or removing items therefore changes relationships tracked against this object.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Keyword)("Domain.LinkKeywordToDrawingAndDocument", "Keyword")
        End Get
        Set(ByVal value As EntityCollection(Of Keyword))
            ' A Nothing value is ignored and the current collection is kept. Otherwise the
            ' supplied collection is installed as this object's Keyword end, which is how a
            ' deserialized collection is joined back to its owner.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Keyword)("Domain.LinkKeywordToDrawingAndDocument", "Keyword", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
