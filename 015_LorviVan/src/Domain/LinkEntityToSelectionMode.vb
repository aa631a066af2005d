Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkEntityToSelectionMode type, mapped to the LinkEntityToSelectionMode table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkEntityToSelectionMode")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkEntityToSelectionMode
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkEntityToSelectionMode object.
    ''' </summary>
    ''' <param name="entityID">Initial value of the EntityID property.</param>
    ''' <param name="selectionModeID">Initial value of the SelectionModeID property.</param>
    Public Shared Function CreateLinkEntityToSelectionMode(ByVal entityID As Global.System.Guid, ByVal selectionModeID As Global.System.Guid) As LinkEntityToSelectionMode
        ' The factory sets both key parts through the setters. SelectionModeType starts as
        ' Nothing.
        Dim newLinkEntityToSelectionMode As New LinkEntityToSelectionMode
        newLinkEntityToSelectionMode.EntityID = entityID
        newLinkEntityToSelectionMode.SelectionModeID = selectionModeID
        Return newLinkEntityToSelectionMode
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityID and SelectionModeID form the entity key. No navigation properties are defined, so
    ''' callers relate rows only through these Guid values.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property EntityID() As Global.System.Guid
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The equality check keeps a same-value assignment from being reported. A real change
            ' is reported before and after the write, because tracked key values may not be
            ' changed.
            If (Me._EntityID <> value) Then
                Me.ReportPropertyChanging("EntityID")
                Me._EntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("EntityID")
            End If
        End Set
    End Property
    Private _EntityID As Global.System.Guid

    ''' <summary>
    ''' SelectionModeID is the second key part, with the same guard as EntityID.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property SelectionModeID() As Global.System.Guid
        Get
            Return Me._SelectionModeID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._SelectionModeID <> value) Then
                Me.ReportPropertyChanging("SelectionModeID")
                Me._SelectionModeID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("SelectionModeID")
            End If
        End Set
    End Property
    Private _SelectionModeID As Global.System.Guid

    ''' <summary>
    ''' SelectionModeType is a nullable integer outside the key. Nothing is accepted because the
    ''' column is nullable.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SelectionModeType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SelectionModeType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Each assignment is reported without comparing to the stored value, so the change
            ' tracker hears about repeats too.
            Me.ReportPropertyChanging("SelectionModeType")
            Me._SelectionModeType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SelectionModeType")
        End Set
    End Property
    Private _SelectionModeType As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
