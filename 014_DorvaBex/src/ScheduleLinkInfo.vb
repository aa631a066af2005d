' Represents a link between an entity and a schedule. It holds only their two Guids and an
' exclusion flag, and the linked objects are fetched from the specification's cache each time
' EntityLink or ScheduleLink is read. Equals, GetHashCode and EntityKey all derive from EntityID
' and ScheduleID, so a link needs its IDs before it is cached or put in a hashed collection.
' Update and add post notifications tagged with the specification. Remove cascades to the schedule
' once its LinkCount reaches zero.
Imports System.Collections.Generic

Public Class ScheduleLinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objScheduleID As Guid
    Private m_objEntityID As Guid
    Private m_boolExcluded As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Takes ParentSpec from the entity, whereas CreateScheduleLinkInfo takes it from the schedule;
    ''' both copy only the two IDs, not the objects.
    ''' </summary>
    Public Sub New(objEntity As Entity, objSchedule As Schedule)
        MyBase.New()
        Me.ParentSpec = objEntity.ParentSpec
        m_objEntityID = objEntity.EntityID
        m_objScheduleID = objSchedule.ScheduleID
    End Sub

    Public Property EntityID As Guid
        Get
            Return m_objEntityID
        End Get
        Set(value As Guid)
            ' Changing EntityID or ScheduleID raises no property-change event, unlike Excluded.
            If (value <> m_objEntityID) Then
                Dim objOldValue As Guid = m_objEntityID
                m_objEntityID = value
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property EntityLink() As Entity
        Get
            ' Builds the cache key from the current ID on every read, so the result follows any
            ' later change to EntityID and reflects whatever the cache holds for that key at that
            ' moment.
            Return Me.ParentSpec.CacheAccessor.Read(Of Entity)(GetEntityKey(Of Entity)(m_objEntityID))
        End Get
    End Property

    Public Property ScheduleID As Guid
        Get
            Return m_objScheduleID
        End Get
        Set(value As Guid)
            If (value <> m_objScheduleID) Then
                Dim objOldValue As Guid = m_objScheduleID
                m_objScheduleID = value
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ScheduleLink() As Schedule
        Get
            Return Me.ParentSpec.CacheAccessor.Read(Of Schedule)(GetEntityKey(Of Schedule)(m_objScheduleID))
        End Get
    End Property

    ''' <summary>
    ''' Routes the base-class exclusion flag to Excluded, so setting IsExcluded goes through the
    ''' same change check and raises the "Excluded" notification.
    ''' </summary>
    Public Overrides Property IsExcluded As Boolean
        Get
            Return Me.Excluded
        End Get
        Set(value As Boolean)
            Me.Excluded = value
        End Set
    End Property

    Public Property Excluded As Boolean
        Get
            Return m_boolExcluded
        End Get
        Set(value As Boolean)
            If (value <> m_boolExcluded) Then
                Dim objOldValue As Boolean = m_boolExcluded
                m_boolExcluded = value
                OnPropertyChanged("Excluded", objOldValue)
            End If
        End Set
    End Property


    Public Shared Function CreateScheduleLinkInfo(objEntity As Entity, objSchedule As Schedule) _
                                           As ScheduleLinkInfo
        Dim objScheduleLinkInfo As New ScheduleLinkInfo
        With objScheduleLinkInfo
            .ParentSpec = objSchedule.ParentSpec
            .EntityID = objEntity.EntityID
            .ScheduleID = objSchedule.ScheduleID
        End With
        Return objScheduleLinkInfo
    End Function

    Public Overrides Sub Update(Optional objEditorIDs As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        ' The base update runs first, then the update notification below is posted.
        MyBase.Update(objEditorIDs, saveQueueItemType)
        RaiseUpdateNotification()
    End Sub

    Public Overrides Sub Remove(objEditorIDs As List(Of Guid), isStructural As Boolean, Optional hardRemove As Boolean = False, Optional removeFromCache As Boolean = False)
        ' The schedule's ID is added to the editor list before the base removal, so that call
        ' receives it.
        objEditorIDs.Add(Me.ScheduleLink.ScheduleID)
        MyBase.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)

        Dim currentSchedule = Me.ScheduleLink

        ' LinkCount is read only after the base removal has run. At zero the schedule is removed
        ' too, always as a soft removal that leaves it in the cache, whatever flags this link was
        ' removed with.
        If Me.ScheduleLink.LinkCount = 0 Then
            currentSchedule.Remove(objEditorIDs, isStructural, False, False)
        End If
    End Sub

    Public Overrides Sub RaiseAddNotification()
        MyBase.RaiseAddNotification()
        Dim objHash As New Hashtable()
        objHash.Add("Specification", Me.ParentSpec)
        NotificationCentre.DefaultCentre().PostNotification("ScheduleLinkInfoDataMapper.Add",
                                                            Me, objHash)
    End Sub

    Public Overrides Sub RaiseUpdateNotification()
        MyBase.RaiseUpdateNotification()
        Dim objHash As New Hashtable()
        objHash.Add("Specification", Me.ParentSpec)
        NotificationCentre.DefaultCentre().PostNotification("ScheduleLinkInfoDataMapper.Update",
                                                            Me, objHash)
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If obj.[GetType]() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim other = DirectCast(obj, ScheduleLinkInfo)
        ' Uses And, so both comparisons run; two links are equal only when both EntityID and
        ' ScheduleID match.
        Return Object.Equals(Me.EntityID, other.EntityID) And Object.Equals(Me.ScheduleID, other.ScheduleID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Xor is symmetric, so a link with the entity and schedule IDs swapped hashes the same;
        ' Equals still tells the two apart.
        Return Me.EntityID.GetHashCode() Xor Me.ScheduleID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' The key string is the type name, entity ID and schedule ID joined by "|". A
            ' different link type holding the same two Guids therefore still gets a different key.
            Return (Me.GetType().Name & "|" & EntityID.ToString() & "|" & ScheduleID.ToString()).GetHashCode()
        End Get
    End Property

End Class
