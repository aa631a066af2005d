Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkClassificationItemToSourceDocument type, mapped to the LinkClassificationItemToSourceDocument table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkClassificationItemToSourceDocument")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkClassificationItemToSourceDocument
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkClassificationItemToSourceDocument object.
    ''' </summary>
    ''' <param name="sourceID">Initial value of the SourceID property.</param>
    ''' <param name="classificationItemID">Initial value of the ClassificationItemID property.</param>
    Public Shared Function CreateLinkClassificationItemToSourceDocument(ByVal sourceID As Global.System.Guid, ByVal classificationItemID As Global.System.Guid) As LinkClassificationItemToSourceDocument
        ' The factory assigns both composite key parts through the public setters rather than the
        ' backing fields, so the same equality check and change reporting apply. DateModified is
        ' not set here and stays Nothing until a caller assigns it.
        Dim newLinkClassificationItemToSourceDocument As New LinkClassificationItemToSourceDocument
        newLinkClassificationItemToSourceDocument.SourceID = sourceID
        newLinkClassificationItemToSourceDocument.ClassificationItemID = classificationItemID
        Return newLinkClassificationItemToSourceDocument
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' SourceID is the first half of the entity key, and ClassificationItemID below is the second.
    ''' Together the pair identifies one link row, so two objects with the same pair count as the
    ''' same entity inside one object context.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property SourceID() As Global.System.Guid
        Get
            Return Me._SourceID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Assigning the value the key already holds raises no events. Only a real change is
            ' reported. This matters because Entity Framework rejects changes to the key values of
            ' an entity it already tracks.
            If (Me._SourceID <> value) Then
                ' Changing is reported before the field is written and Changed after it, so the
                ' tracker can capture the original value first. Reversing the two calls would
                ' record the new value as the original.
                Me.ReportPropertyChanging("SourceID")
                Me._SourceID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("SourceID")
            End If
        End Set
    End Property
    Private _SourceID As Global.System.Guid

    ''' <summary>
    ''' This is the second key part, guarded the same way as SourceID. Changing only one of the two
    ''' parts still gives a different entity key.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ClassificationItemID() As Global.System.Guid
        Get
            Return Me._ClassificationItemID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._ClassificationItemID <> value) Then
                Me.ReportPropertyChanging("ClassificationItemID")
                Me._ClassificationItemID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ClassificationItemID")
            End If
        End Set
    End Property
    Private _ClassificationItemID As Global.System.Guid

    ''' <summary>
    ''' This is a nullable, non-key column. Unlike the key setters there is no equality check, so
    ''' every assignment is reported to the change tracker, even when it repeats the current value.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateModified() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateModified
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateModified")
            Me._DateModified = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateModified")
        End Set
    End Property
    Private _DateModified As Global.System.Nullable(Of Date)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' The related ClassificationItem is read and written through the relationship manager. The
    ''' name "Domain.FK_LinkClassificationItemToSourceDocument_0" is the attribute's namespace
    ''' "Domain" and relationship name joined by a dot, and "ClassificationItem" is the target role,
    ''' so these strings must stay in step with the attribute and the model. XmlIgnore and
    ''' SoapIgnore keep XML and SOAP serialization from following into the related object.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "FK_LinkClassificationItemToSourceDocument_0", "ClassificationItem")> _
    Public Property ClassificationItem() As ClassificationItem
        Get
            ' Value is Nothing while the related item is not in memory. Calling Load on
            ' ClassificationItemReference fetches it.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.FK_LinkClassificationItemToSourceDocument_0", "ClassificationItem").Value
        End Get
        Set(ByVal value As ClassificationItem)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.FK_LinkClassificationItemToSourceDocument_0", "ClassificationItem").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This returns the EntityReference itself, which can hold the related item's EntityKey even
    ''' when the item is not loaded. Marking it as a data member lets DataContract serialization
    ''' carry the relationship.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ClassificationItemReference() As EntityReference(Of ClassificationItem)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.FK_LinkClassificationItemToSourceDocument_0", "ClassificationItem")
        End Get
        Set(ByVal value As EntityReference(Of ClassificationItem))
            ' A Nothing value is ignored rather than clearing the relationship. A non-null
            ' reference is attached through InitializeRelatedReference, the framework's hook for
            ' restoring a deserialized reference.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of ClassificationItem)("Domain.FK_LinkClassificationItemToSourceDocument_0", "ClassificationItem", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the same pattern for the SourceDocument end, under the relationship
    ''' "SourceDocument_LinkClassificationItemToSourceDocument_FK1". Setting Value changes which
    ''' document this link row points to.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "SourceDocument_LinkClassificationItemToSourceDocument_FK1", "SourceDocument")> _
    Public Property SourceDocument() As SourceDocument
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkClassificationItemToSourceDocument_FK1", "SourceDocument").Value
        End Get
        Set(ByVal value As SourceDocument)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkClassificationItemToSourceDocument_FK1", "SourceDocument").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the reference to the related SourceDocument, used to Load it or read its key. The
    ''' setter ignores Nothing, as the ClassificationItem reference setter does.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property SourceDocumentReference() As EntityReference(Of SourceDocument)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkClassificationItemToSourceDocument_FK1", "SourceDocument")
        End Get
        Set(ByVal value As EntityReference(Of SourceDocument))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of SourceDocument)("Domain.SourceDocument_LinkClassificationItemToSourceDocument_FK1", "SourceDocument", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
