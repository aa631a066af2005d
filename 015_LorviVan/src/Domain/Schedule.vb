Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Schedule type, mapped to the Schedule table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Schedule")> _
<DataContract(IsReference:=True)> _
Partial Public Class Schedule
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Schedule object.
    ''' </summary>
    ''' <param name="scheduleID">Initial value of the ScheduleID property.</param>
    Public Shared Function CreateSchedule(ByVal scheduleID As Global.System.Guid) As Schedule
        ' Only ScheduleID is set. ScheduleType, IsVertical, Excluded, the audit fields and the
        ' three checkout fields all start as Nothing.
        Dim newSchedule As New Schedule
        newSchedule.ScheduleID = scheduleID
        Return newSchedule
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' ScheduleID is the non-nullable entity key.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ScheduleID() As Global.System.Guid
        Get
            Return Me._ScheduleID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Assigning the Guid the schedule already holds does nothing, so no key-change
            ' notification is raised.
            If (Me._ScheduleID <> value) Then
                Me.ReportPropertyChanging("ScheduleID")
                Me._ScheduleID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ScheduleID")
            End If
        End Set
    End Property
    Private _ScheduleID As Global.System.Guid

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

    ''' <summary>
    ''' IsVertical is a three-state Boolean?: True, False or Nothing. In a Visual Basic If, a
    ''' Nothing condition counts as False, so "If s.IsVertical Then" treats an unset schedule
    ''' exactly like an explicit False.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsVertical() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsVertical
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsVertical")
            Me._IsVertical = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsVertical")
        End Set
    End Property
    Private _IsVertical As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' ScheduleType is a raw Integer? with no range check here. Nothing and 0 are different values.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ScheduleType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ScheduleType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("ScheduleType")
            Me._ScheduleType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ScheduleType")
        End Set
    End Property
    Private _ScheduleType As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' ReferenceID is a nullable string, not a Guid like ScheduleID. Nothing in this class ties it
    ''' to any other entity's key.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ReferenceID() As Global.System.String
        Get
            Return Me._ReferenceID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ReferenceID")
            Me._ReferenceID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ReferenceID")
        End Set
    End Property
    Private _ReferenceID As Global.System.String

    ''' <summary>
    ''' The audit pairs here are CreatedUserID/CreatedDate and ModifiedByUserID/ModifiedByDate.
    ''' Report and PrintReport use LastModified names instead, so code that handles audit fields
    ''' across types must use each type's own property names.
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

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ModifiedByUserID() As Global.System.String
        Get
            Return Me._ModifiedByUserID
        End Get
        Set(ByVal value As Global.System.String)
            ' Every assignment is reported, even of the current user ID.
            Me.ReportPropertyChanging("ModifiedByUserID")
            Me._ModifiedByUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ModifiedByUserID")
        End Set
    End Property
    Private _ModifiedByUserID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ModifiedByDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._ModifiedByDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("ModifiedByDate")
            Me._ModifiedByDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ModifiedByDate")
        End Set
    End Property
    Private _ModifiedByDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' Excluded is also a three-state Boolean?. In an If test, Nothing behaves as False, so a
    ''' schedule whose Excluded was never set is treated as not excluded.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Excluded() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Excluded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("Excluded")
            Me._Excluded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Excluded")
        End Set
    End Property
    Private _Excluded As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' The name "CAWSNoation" must appear identically in the property and in both notification
    ''' strings, or the change tracker cannot match the property.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CAWSNoation() As Global.System.String
        Get
            Return Me._CAWSNoation
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CAWSNoation")
            Me._CAWSNoation = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CAWSNoation")
        End Set
    End Property
    Private _CAWSNoation As Global.System.String

    ''' <summary>
    ''' CheckedOutDate, CheckedOutUserID and CheckedOutMachine are written independently. Nothing in
    ''' this class sets or clears them together, so check-out and check-in code must assign all
    ''' three itself. Readers should not assume one is set because another is.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._CheckedOutDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            ' Assigning Nothing is accepted and reported, which is how the date is cleared on
            ' check-in.
            Me.ReportPropertyChanging("CheckedOutDate")
            Me._CheckedOutDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CheckedOutDate")
        End Set
    End Property
    Private _CheckedOutDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutUserID() As Global.System.String
        Get
            Return Me._CheckedOutUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CheckedOutUserID")
            Me._CheckedOutUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CheckedOutUserID")
        End Set
    End Property
    Private _CheckedOutUserID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutMachine() As Global.System.String
        Get
            Return Me._CheckedOutMachine
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CheckedOutMachine")
            Me._CheckedOutMachine = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CheckedOutMachine")
        End Set
    End Property
    Private _CheckedOutMachine As Global.System.String

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' LinkEntityToSchedules exposes the link entities themselves, not Entity objects.
    ''' Report.Entities, by contrast, skips the link and reaches Entity directly.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Schedule_LinkEntityToSchedule_FK1", "LinkEntityToSchedule")> _
    Public Property LinkEntityToSchedules() As EntityCollection(Of LinkEntityToSchedule)
        Get
            ' On a new schedule this returns an empty collection rather than Nothing. The
            ' qualified name and role must match the attribute above.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkEntityToSchedule)("Domain.Schedule_LinkEntityToSchedule_FK1", "LinkEntityToSchedule")
        End Get
        Set(ByVal value As EntityCollection(Of LinkEntityToSchedule))
            ' A Nothing assignment is ignored, so this setter cannot clear the links.
            If Not value Is Nothing Then
                ' InitializeRelatedCollection throws if the relationship's collection is already
                ' initialized. Ordinary code should add to or remove from the existing collection
                ' instead.
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkEntityToSchedule)("Domain.Schedule_LinkEntityToSchedule_FK1", "LinkEntityToSchedule", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
