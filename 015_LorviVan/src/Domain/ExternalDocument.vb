Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.ExternalDocument type, mapped to the ExternalDocument table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="ExternalDocument")> _
<DataContract(IsReference:=True)> _
Partial Public Class ExternalDocument
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new ExternalDocument object.
    ''' </summary>
    ''' <param name="externalDocumentId">Initial value of the ExternalDocumentId property.</param>
    ''' <param name="referenceID">Initial value of the ReferenceID property.</param>
    ''' <param name="linkId">Initial value of the LinkId property.</param>
    ''' <param name="visibleText">Initial value of the VisibleText property.</param>
    ''' <param name="sourceDB">Initial value of the SourceDB property.</param>
    ''' <param name="groupKey">Initial value of the GroupKey property.</param>
    ''' <param name="subGroupKey">Initial value of the SubGroupKey property.</param>
    ''' <param name="workSectionKey">Initial value of the WorkSectionKey property.</param>
    Public Shared Function CreateExternalDocument(ByVal externalDocumentId As Global.System.Guid, ByVal referenceID As Global.System.String, ByVal linkId As Global.System.String, ByVal visibleText As Global.System.String, ByVal sourceDB As Short, ByVal groupKey As Global.System.String, ByVal subGroupKey As Global.System.String, ByVal workSectionKey As Global.System.String) As ExternalDocument
        ' Builds a detached entity with every non-nullable column filled in, leaving Tpe, Tpe2,
        ' ClauseKey and Location as Nothing. Each assignment goes through the property setter, so
        ' passing Nothing for any of the six string arguments makes SetValidValue throw a
        ' ConstraintException before the object is returned. The result belongs to no context; it
        ' has to be added to one before a save can insert it.
        Dim newExternalDocument As New ExternalDocument
        newExternalDocument.ExternalDocumentId = externalDocumentId
        newExternalDocument.ReferenceID = referenceID
        newExternalDocument.LinkId = linkId
        newExternalDocument.VisibleText = visibleText
        newExternalDocument.SourceDB = sourceDB
        newExternalDocument.GroupKey = groupKey
        newExternalDocument.SubGroupKey = subGroupKey
        newExternalDocument.WorkSectionKey = workSectionKey
        Return newExternalDocument
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' Entity key of the row. DataMember lets DataContract serialization carry it, and IsReference
    ''' on the class means an instance reached twice in one graph is written once and then
    ''' referenced.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ExternalDocumentId() As Global.System.Guid
        Get
            Return Me._ExternalDocumentId
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Only a different Guid gets past this check, so assigning the current key again
            ' raises no notifications. A real change on an entity that a context is tracking, and
            ' that is not newly added, makes ReportPropertyChanging throw, because Entity
            ' Framework does not allow a tracked key to be altered.
            If (Me._ExternalDocumentId <> value) Then
                Me.ReportPropertyChanging("ExternalDocumentId")
                ' The write sits between the Changing and Changed reports, so the change tracker
                ' and any PropertyChanging or PropertyChanged listeners see the old value first
                ' and the new value after.
                Me._ExternalDocumentId = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ExternalDocumentId")
            End If
        End Set
    End Property
    Private _ExternalDocumentId As Global.System.Guid

    ''' <summary>
    ''' Required text column. The setter below has no equality check, so assigning the same string
    ''' again still raises both notifications.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property ReferenceID() As Global.System.String
        Get
            Return Me._ReferenceID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ReferenceID")
            ' False marks the value as non-nullable, so assigning Nothing throws a
            ' ConstraintException here and _ReferenceID keeps its previous value.
            Me._ReferenceID = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("ReferenceID")
        End Set
    End Property
    Private _ReferenceID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property LinkId() As Global.System.String
        Get
            Return Me._LinkId
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LinkId")
            ' The same non-null rule as ReferenceID applies, so LinkId can never be read back as
            ' Nothing once the entity is built through the factory.
            Me._LinkId = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("LinkId")
        End Set
    End Property
    Private _LinkId As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property VisibleText() As Global.System.String
        Get
            Return Me._VisibleText
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("VisibleText")
            ' VisibleText must hold text. A ConstraintException raised here reaches the caller of
            ' the setter, which may be the factory method.
            Me._VisibleText = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("VisibleText")
        End Set
    End Property
    Private _VisibleText As Global.System.String

    ''' <summary>
    ''' Short holds -32768 to 32767. A caller converting an Integer such as 40000 with CShort fails
    ''' with an OverflowException before this setter ever runs.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property SourceDB() As Short
        Get
            Return Me._SourceDB
        End Get
        Set(ByVal value As Short)
            Me.ReportPropertyChanging("SourceDB")
            Me._SourceDB = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SourceDB")
        End Set
    End Property
    Private _SourceDB As Short

    ''' <summary>
    ''' One of four optional columns. None of them is set by the factory, and each can be cleared
    ''' again by assigning Nothing.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Tpe() As Global.System.String
        Get
            Return Me._Tpe
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Tpe")
            ' True allows Nothing, which is stored as NULL. Tpe2, and ClauseKey further down,
            ' follow the same rule.
            Me._Tpe = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Tpe")
        End Set
    End Property
    Private _Tpe As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Tpe2() As Global.System.String
        Get
            Return Me._Tpe2
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Tpe2")
            Me._Tpe2 = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Tpe2")
        End Set
    End Property
    Private _Tpe2 As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property GroupKey() As Global.System.String
        Get
            Return Me._GroupKey
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("GroupKey")
            ' GroupKey, SubGroupKey and WorkSectionKey are each checked on their own. Nothing in
            ' this class makes them agree with one another or with any other row.
            Me._GroupKey = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("GroupKey")
        End Set
    End Property
    Private _GroupKey As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property SubGroupKey() As Global.System.String
        Get
            Return Me._SubGroupKey
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("SubGroupKey")
            Me._SubGroupKey = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("SubGroupKey")
        End Set
    End Property
    Private _SubGroupKey As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)> _
    Public Property WorkSectionKey() As Global.System.String
        Get
            Return Me._WorkSectionKey
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("WorkSectionKey")
            Me._WorkSectionKey = StructuralObject.SetValidValue(value, False)
            Me.ReportPropertyChanged("WorkSectionKey")
        End Set
    End Property
    Private _WorkSectionKey As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ClauseKey() As Global.System.String
        Get
            Return Me._ClauseKey
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ClauseKey")
            Me._ClauseKey = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ClauseKey")
        End Set
    End Property
    Private _ClauseKey As Global.System.String

    ''' <summary>
    ''' HasValue False stands for NULL. Any Integer is accepted, including 0 and negative values,
    ''' because the setter applies no range check.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Location() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Location
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Location")
            Me._Location = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Location")
        End Set
    End Property
    Private _Location As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
