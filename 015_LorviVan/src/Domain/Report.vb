Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Report type, mapped to the Report table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Report")> _
<DataContract(IsReference:=True)> _
Partial Public Class Report
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Report object.
    ''' </summary>
    ''' <param name="reportID">Initial value of the ReportID property.</param>
    Public Shared Function CreateReport(ByVal reportID As Global.System.Guid) As Report
        ' Only ReportID is set. Name, ReportEnum, audit fields and the Entities collection start
        ' empty.
        Dim newReport As New Report
        newReport.ReportID = reportID
        Return newReport
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' ReportID is the non-nullable entity key.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ReportID() As Global.System.Guid
        Get
            Return Me._ReportID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Reporting only genuine changes keeps a same-value assignment from tripping the
            ' context's rule against modifying keys of tracked entities.
            If (Me._ReportID <> value) Then
                Me.ReportPropertyChanging("ReportID")
                Me._ReportID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ReportID")
            End If
        End Set
    End Property
    Private _ReportID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReportName() As Global.System.String
        Get
            Return Me._ReportName
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ReportName")
            Me._ReportName = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ReportName")
        End Set
    End Property
    Private _ReportName As Global.System.String

    ''' <summary>
    ''' ReportEnum is an Integer? with no range check here. Nothing is distinct from 0, so callers
    ''' must test HasValue.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReportEnum() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ReportEnum
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("ReportEnum")
            Me._ReportEnum = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ReportEnum")
        End Set
    End Property
    Private _ReportEnum As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' The creation and modification user IDs are free strings. Nothing in this class fills them or
    ''' checks them against any user record.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedUserID() As Global.System.String
        Get
            Return Me._CreatedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CreatedUserID")
            Me._CreatedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CreatedUserID")
        End Set
    End Property
    Private _CreatedUserID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedUserID() As Global.System.String
        Get
            Return Me._LastModifiedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LastModifiedUserID")
            Me._LastModifiedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LastModifiedUserID")
        End Set
    End Property
    Private _LastModifiedUserID As Global.System.String

    ''' <summary>
    ''' CreatedDate and LastModifedDate are independent nullable dates. Neither is set automatically
    ''' on save by this class.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._CreatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("CreatedDate")
            Me._CreatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CreatedDate")
        End Set
    End Property
    Private _CreatedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' The property name and the strings passed to ReportPropertyChanging and ReportPropertyChanged
    ''' all use the spelling "LastModifedDate". These must stay identical to each other and to the
    ''' model mapping, or change tracking cannot find the property.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModifedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            ' Each assignment is reported even if the date is unchanged.
            Me.ReportPropertyChanging("LastModifedDate")
            Me._LastModifedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModifedDate")
        End Set
    End Property
    Private _LastModifedDate As Global.System.Nullable(Of Date)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' Entities reaches Entity objects directly through LinkEntityToReport. The same qualified name
    ''' and role appear in the getter and setter and must stay in step with this attribute.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkEntityToReport", "Entity")> _
    Public Property Entities() As EntityCollection(Of Entity)
        Get
            ' On a report with no links yet, this returns an empty collection rather than Nothing,
            ' so callers can add to it straight away.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Entity)("Domain.LinkEntityToReport", "Entity")
        End Get
        Set(ByVal value As EntityCollection(Of Entity))
            ' A Nothing assignment does nothing, so it cannot detach the report from its entities.
            If Not value Is Nothing Then
                ' This is meant for restoring a deserialized collection. It throws if the
                ' relationship's collection is already initialized.
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Entity)("Domain.LinkEntityToReport", "Entity", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
