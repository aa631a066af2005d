Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkEntityToParentSystem type, mapped to the LinkEntityToParentSystem table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkEntityToParentSystem")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkEntityToParentSystem
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkEntityToParentSystem object.
    ''' </summary>
    ''' <param name="entityID">Initial value of the EntityID property.</param>
    ''' <param name="systemID">Initial value of the SystemID property.</param>
    Public Shared Function CreateLinkEntityToParentSystem(ByVal entityID As Global.System.Guid, ByVal systemID As Global.System.Guid) As LinkEntityToParentSystem
        ' The factory fills both key parts through the setters. IsExcluded stays Nothing until
        ' assigned.
        Dim newLinkEntityToParentSystem As New LinkEntityToParentSystem
        newLinkEntityToParentSystem.EntityID = entityID
        newLinkEntityToParentSystem.SystemID = systemID
        Return newLinkEntityToParentSystem
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityID and SystemID together form the entity key. This class has no navigation properties,
    ''' so the related rows are known only through these two Guid values.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property EntityID() As Global.System.Guid
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Reassigning the current key value does nothing. A different value is reported around
            ' the write, because the tracker does not accept key changes on tracked entities.
            If (Me._EntityID <> value) Then
                Me.ReportPropertyChanging("EntityID")
                Me._EntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("EntityID")
            End If
        End Set
    End Property
    Private _EntityID As Global.System.Guid

    ''' <summary>
    ''' SystemID is the second key part, guarded the same way as EntityID.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property SystemID() As Global.System.Guid
        Get
            Return Me._SystemID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._SystemID <> value) Then
                Me.ReportPropertyChanging("SystemID")
                Me._SystemID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("SystemID")
            End If
        End Set
    End Property
    Private _SystemID As Global.System.Guid

    ''' <summary>
    ''' IsExcluded is a three-state flag: True, False or Nothing. Nothing is allowed because the
    ''' column is declared nullable.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsExcluded() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsExcluded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            ' There is no comparison before reporting, so every assignment is signalled to the
            ' change tracker, even one that repeats the current value.
            Me.ReportPropertyChanging("IsExcluded")
            Me._IsExcluded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsExcluded")
        End Set
    End Property
    Private _IsExcluded As Global.System.Nullable(Of Boolean)

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
