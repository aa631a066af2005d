Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.SourceDocument type, mapped to the SourceDocument table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="SourceDocument")> _
<DataContract(IsReference:=True)> _
Partial Public Class SourceDocument
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new SourceDocument object.
    ''' </summary>
    ''' <param name="sourceID">Initial value of the SourceID property.</param>
    Public Shared Function CreateSourceDocument(ByVal sourceID As Global.System.Guid) As SourceDocument
        ' Only the key is set here; ProjectNumber, Title, Path, LastModifiedDate and ServiceLevel
        ' stay Nothing, which their IsNullable:=True mappings accept. The new object is not
        ' tracked by any context until it is added to one.
        Dim newSourceDocument As New SourceDocument
        newSourceDocument.SourceID = sourceID
        Return newSourceDocument
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' This is the key property: Entity Framework builds the entity key from this value, and
    ''' IsNullable:=False fits the non-nullable Guid type.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property SourceID() As Global.System.Guid
        Get
            Return Me._SourceID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Assigning the value it already holds does nothing, so no change notifications fire.
            ' Re-assigning the same key to a tracked entity therefore never reaches the change
            ' tracker, which does not let a tracked entity's key change.
            If (Me._SourceID <> value) Then
                Me.ReportPropertyChanging("SourceID")
                ' A Guid has nothing to check, so SetValidValue hands the value back unchanged.
                Me._SourceID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("SourceID")
            End If
        End Set
    End Property
    Private _SourceID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ProjectNumber() As Global.System.String
        Get
            Return Me._ProjectNumber
        End Get
        Set(ByVal value As Global.System.String)
            ' Unlike the key setter, there is no equality check, so every assignment is reported,
            ' even of the same text; on a tracked entity that marks ProjectNumber as modified.
            Me.ReportPropertyChanging("ProjectNumber")
            ' The True argument tells SetValidValue the column is nullable, so Nothing is stored
            ' as is instead of raising a constraint error; Title and Path follow the same pattern.
            Me._ProjectNumber = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ProjectNumber")
        End Set
    End Property
    Private _ProjectNumber As Global.System.String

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
    Public Property Path() As Global.System.String
        Get
            Return Me._Path
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Path")
            Me._Path = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Path")
        End Set
    End Property
    Private _Path As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            ' The name passed to ReportPropertyChanging and ReportPropertyChanged must match the
            ' mapped property name exactly, since the change tracker looks the member up by that
            ' string.
            Me.ReportPropertyChanging("LastModifiedDate")
            Me._LastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModifiedDate")
        End Set
    End Property
    Private _LastModifiedDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ServiceLevel() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ServiceLevel
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("ServiceLevel")
            Me._ServiceLevel = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ServiceLevel")
        End Set
    End Property
    Private _ServiceLevel As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XmlIgnore and SoapIgnore keep XML and SOAP serializers from walking into the link rows.
    ''' DataMember keeps the collection in data contract output, where IsReference:=True on the
    ''' class lets the back-references between document and links be written once instead of
    ''' looping.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "SourceDocument_LinkClassificationItemToSourceDocument_FK1", "LinkClassificationItemToSourceDocument")> _
    Public Property LinkClassificationItemToSourceDocuments() As EntityCollection(Of LinkClassificationItemToSourceDocument)
        Get
            ' The collection is not stored in a field: each read asks the RelationshipManager for
            ' the collection of this relationship name and target role, so both strings must match
            ' the relationship declared in the attribute.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkClassificationItemToSourceDocument)("Domain.SourceDocument_LinkClassificationItemToSourceDocument_FK1", "LinkClassificationItemToSourceDocument")
        End Get
        Set(ByVal value As EntityCollection(Of LinkClassificationItemToSourceDocument))
            ' Assigning Nothing is silently ignored, so this setter can attach a collection, as a
            ' deserializer does, but can never detach one.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkClassificationItemToSourceDocument)("Domain.SourceDocument_LinkClassificationItemToSourceDocument_FK1", "LinkClassificationItemToSourceDocument", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "SourceDocument_LinkEntityToSourceDocument_FK1", "LinkEntityToSourceDocument")> _
    Public Property LinkEntityToSourceDocuments() As EntityCollection(Of LinkEntityToSourceDocument)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkEntityToSourceDocument)("Domain.SourceDocument_LinkEntityToSourceDocument_FK1", "LinkEntityToSourceDocument")
        End Get
        Set(ByVal value As EntityCollection(Of LinkEntityToSourceDocument))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkEntityToSourceDocument)("Domain.SourceDocument_LinkEntityToSourceDocument_FK1", "LinkEntityToSourceDocument", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
