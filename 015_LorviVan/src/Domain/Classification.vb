Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Classification type, mapped to the Classification table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Classification")> _
<DataContract(IsReference:=True)> _
Partial Public Class Classification
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Classification object.
    ''' </summary>
    ''' <param name="classificationID">Initial value of the ClassificationID property.</param>
    Public Shared Function CreateClassification(ByVal classificationID As Global.System.Guid) As Classification
        ' Only the key is filled in here. ClassificationName, Source, Edition, EditionDate and
        ' GuidanceID are all mapped as nullable and stay Nothing until assigned, so a
        ' Classification made by this factory has an identity but no descriptive data.
        Dim newClassification As New Classification
        newClassification.ClassificationID = classificationID
        Return newClassification
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' ClassificationID is the entity key and the only column mapped with IsNullable False. A
    ''' Classification made with New instead of CreateClassification keeps the default Guid as its
    ''' key until one is assigned.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ClassificationID() As Global.System.Guid
        Get
            Return Me._ClassificationID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The equality test makes assigning the current key a no-op, with no change events.
            ' Entity Framework refuses a reported change to the key of an entity it already
            ' tracks, and this guard keeps same-value assignments out of that path. A different
            ' value on a tracked entity still reaches it.
            If (Me._ClassificationID <> value) Then
                Me.ReportPropertyChanging("ClassificationID")
                Me._ClassificationID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ClassificationID")
            End If
        End Set
    End Property
    Private _ClassificationID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ClassificationName() As Global.System.String
        Get
            Return Me._ClassificationName
        End Get
        Set(ByVal value As Global.System.String)
            ' Unlike the key setter, this setter reports a change on every assignment, even when
            ' the new name equals the old one. The same holds for Source, Edition, EditionDate and
            ' GuidanceID.
            Me.ReportPropertyChanging("ClassificationName")
            ' The True argument declares the column nullable, so Nothing is stored as given. With
            ' False, SetValidValue would throw a ConstraintException on Nothing.
            Me._ClassificationName = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ClassificationName")
        End Set
    End Property
    Private _ClassificationName As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Source() As Global.System.String
        Get
            Return Me._Source
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Source")
            Me._Source = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Source")
        End Set
    End Property
    Private _Source As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Edition() As Global.System.String
        Get
            Return Me._Edition
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Edition")
            Me._Edition = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Edition")
        End Set
    End Property
    Private _Edition As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property EditionDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._EditionDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("EditionDate")
            ' Nothing here means no edition date is recorded, and SetValidValue passes it through
            ' unchanged. No check links EditionDate to the Edition string.
            Me._EditionDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("EditionDate")
        End Set
    End Property
    Private _EditionDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property GuidanceID() As Global.System.String
        Get
            Return Me._GuidanceID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("GuidanceID")
            ' GuidanceID is a string rather than a Guid, so no format is checked here. Any text is
            ' stored, and only Nothing versus a value is distinguished.
            Me._GuidanceID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("GuidanceID")
        End Set
    End Property
    Private _GuidanceID As Global.System.String

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
