Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.ValidatePolling type, mapped to the ValidatePolling table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="ValidatePolling")> _
<DataContract(IsReference:=True)> _
Partial Public Class ValidatePolling
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new ValidatePolling object.
    ''' </summary>
    ''' <param name="validatePollingID">Initial value of the ValidatePollingID property.</param>
    Public Shared Function CreateValidatePolling(ByVal validatePollingID As Global.System.Guid) As ValidatePolling
        ' Creates a detached ValidatePolling with only its key set. It has to be added with
        ' emSpecification.AddToValidatePollings before SaveChanges will insert it.
        Dim newValidatePolling As New ValidatePolling
        newValidatePolling.ValidatePollingID = validatePollingID
        Return newValidatePolling
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' This is the entity key. It is the value that ValidateGuidance.ValidatePollingID may hold,
    ''' though no association enforces that link.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ValidatePollingID() As Global.System.Guid
        Get
            Return Me._ValidatePollingID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The setter reports a change only when the key really differs, so setting the same
            ' key again on an attached entity raises nothing.
            If (Me._ValidatePollingID <> value) Then
                Me.ReportPropertyChanging("ValidatePollingID")
                Me._ValidatePollingID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ValidatePollingID")
            End If
        End Set
    End Property
    Private _ValidatePollingID As Global.System.Guid

    ''' <summary>
    ''' Nullable, so a polling can exist without a recorded start. Nothing in this class sets it
    ''' automatically.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property StartDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._StartDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("StartDate")
            Me._StartDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("StartDate")
        End Set
    End Property
    Private _StartDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' String that allows Nothing (the True argument to SetValidValue). It is not linked to the
    ''' Users set by any declared relationship.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property StartedByUserID() As Global.System.String
        Get
            Return Me._StartedByUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("StartedByUserID")
            Me._StartedByUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("StartedByUserID")
        End Set
    End Property
    Private _StartedByUserID As Global.System.String

    ''' <summary>
    ''' Nullable Boolean with three states. Nothing is distinct from False, so a check for an
    ''' unfinished polling has to decide how to treat Nothing.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Complete() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Complete
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("Complete")
            Me._Complete = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Complete")
        End Set
    End Property
    Private _Complete As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' String that allows Nothing. Like the other setters, it reports a change on every assignment.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ServerID() As Global.System.String
        Get
            Return Me._ServerID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ServerID")
            Me._ServerID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ServerID")
        End Set
    End Property
    Private _ServerID As Global.System.String

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
