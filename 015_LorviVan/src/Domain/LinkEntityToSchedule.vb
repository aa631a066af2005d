Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LinkEntityToSchedule type, mapped to the LinkEntityToSchedule table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LinkEntityToSchedule")> _
<DataContract(IsReference:=True)> _
Partial Public Class LinkEntityToSchedule
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LinkEntityToSchedule object.
    ''' </summary>
    ''' <param name="entityID">Initial value of the EntityID property.</param>
    ''' <param name="scheduleID">Initial value of the ScheduleID property.</param>
    Public Shared Function CreateLinkEntityToSchedule(ByVal entityID As Global.System.Guid, ByVal scheduleID As Global.System.Guid) As LinkEntityToSchedule
        ' Both key parts are set through their setters. Excluded and the two navigation properties
        ' are left unset.
        Dim newLinkEntityToSchedule As New LinkEntityToSchedule
        newLinkEntityToSchedule.EntityID = entityID
        newLinkEntityToSchedule.ScheduleID = scheduleID
        Return newLinkEntityToSchedule
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityID is half of the composite key, with ScheduleID. Two link objects holding the same
    ''' pair are the same entity to the context.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property EntityID() As Global.System.Guid
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The guard skips notification when the key is assigned its current value. Only a real
            ' change is reported, because key changes are rejected on tracked entities.
            If (Me._EntityID <> value) Then
                Me.ReportPropertyChanging("EntityID")
                Me._EntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("EntityID")
            End If
        End Set
    End Property
    Private _EntityID As Global.System.Guid

    ''' <summary>
    ''' ScheduleID is the second key part, handled the same way as EntityID.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ScheduleID() As Global.System.Guid
        Get
            Return Me._ScheduleID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._ScheduleID <> value) Then
                Me.ReportPropertyChanging("ScheduleID")
                Me._ScheduleID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ScheduleID")
            End If
        End Set
    End Property
    Private _ScheduleID As Global.System.Guid

    ''' <summary>
    ''' Excluded is a nullable Boolean outside the key, so it can be True, False or Nothing.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Excluded() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Excluded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            ' Unlike the key setters, this one reports every assignment, so writing the same value
            ' again still notifies the change tracker.
            Me.ReportPropertyChanging("Excluded")
            Me._Excluded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Excluded")
        End Set
    End Property
    Private _Excluded As Global.System.Nullable(Of Boolean)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' The related Entity comes from the relationship "Domain.Entity_LinkEntityToSchedule_FK1",
    ''' role "Entity". That name is the attribute's namespace and relationship name joined by a dot,
    ''' and both must agree with the model. XML and SOAP serialization do not descend into it.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkEntityToSchedule_FK1", "Entity")> _
    Public Property Entity() As Entity
        Get
            ' Nothing is returned when the entity is not in memory. Load on EntityReference
            ' retrieves it.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSchedule_FK1", "Entity").Value
        End Get
        Set(ByVal value As Entity)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSchedule_FK1", "Entity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This exposes the EntityReference, which keeps the related key and supports Load. It is a
    ''' data member so DataContract serialization preserves the link.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property EntityReference() As EntityReference(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSchedule_FK1", "Entity")
        End Get
        Set(ByVal value As EntityReference(Of Entity))
            ' Passing Nothing has no effect. A real reference is installed through
            ' InitializeRelatedReference for this relationship.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Entity)("Domain.Entity_LinkEntityToSchedule_FK1", "Entity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the Schedule end, under "Domain.Schedule_LinkEntityToSchedule_FK1" with role
    ''' "Schedule". Setting it points this link at a different schedule through the reference's
    ''' Value.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Schedule_LinkEntityToSchedule_FK1", "Schedule")> _
    Public Property Schedule() As Schedule
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Schedule)("Domain.Schedule_LinkEntityToSchedule_FK1", "Schedule").Value
        End Get
        Set(ByVal value As Schedule)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Schedule)("Domain.Schedule_LinkEntityToSchedule_FK1", "Schedule").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the reference object for the schedule. Its setter ignores Nothing, as the Entity
    ''' reference setter does.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ScheduleReference() As EntityReference(Of Schedule)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Schedule)("Domain.Schedule_LinkEntityToSchedule_FK1", "Schedule")
        End Get
        Set(ByVal value As EntityReference(Of Schedule))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Schedule)("Domain.Schedule_LinkEntityToSchedule_FK1", "Schedule", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
