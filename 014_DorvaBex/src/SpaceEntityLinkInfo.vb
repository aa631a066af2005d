''' <summary>
''' Links one space to one entity by storing their two Guids. The CreateSpaceEntityLinkInfo factory
''' copies the space's ParentSpec along with both ids. The Space and Entity properties resolve those
''' ids back into objects through ParentSpec.CacheAccessor, so ParentSpec must be set before either
''' is read. Equals, GetHashCode and EntityKey are all computed from the SpaceID and EntityID pair,
''' so two links holding the same ids compare equal and share one key. Setting SpaceID or EntityID
''' raises OnPropertyChanged with the old value, but only when the value actually changes.
''' </summary>
Public Class SpaceEntityLinkInfo
    Inherits QUAVOVEXSpecObject

    Shared Function CreateSpaceEntityLinkInfo(space As Space, entity As Entity) As SpaceEntityLinkInfo
        Dim newSpaceEntityLinkInfo As New SpaceEntityLinkInfo()
        newSpaceEntityLinkInfo.ParentSpec = space.ParentSpec
        newSpaceEntityLinkInfo.SpaceID = space.SpaceID
        newSpaceEntityLinkInfo.EntityID = entity.EntityID
        Return newSpaceEntityLinkInfo
    End Function

#Region "Public Properties"

    ''' <summary>
    '''     ID of the parent object (Space)
    ''' </summary>
    Private m_objSpaceID As Guid
    Public Property SpaceID As Guid
        Get
            Return m_objSpaceID
        End Get
        Set(
            ByVal value As Guid)
            If value <> m_objSpaceID Then
                Dim objOldValue As Guid = m_objSpaceID

                ' Set the value
                m_objSpaceID = value
                OnPropertyChanged("SpaceID", objOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ID of the parent editor (Checklist Item)
    ''' </summary>
    Private m_EditorID As Guid
    Public Property EditorID() As Guid
        Get
            Return m_EditorID
        End Get
        Set(ByVal Value As Guid)
            ' Unlike SpaceID and EntityID, a change here raises no OnPropertyChanged notification.
            If Value <> m_EditorID Then
                m_EditorID = Value
            End If
        End Set
    End Property
    Public ReadOnly Property Space As Space
        Get
            ' The cache is read on every access, so the result follows whatever the cache holds
            ' for this SpaceID at that moment.
            Return ParentSpec.CacheAccessor.Read(Of Space)(GetEntityKey(Of Space)(m_objSpaceID))
        End Get
    End Property


    ''' <summary>
    '''     Parent object id
    ''' </summary>
    Private m_objEntityID As Guid
    Public Property EntityID As Guid
        Get
            Return m_objEntityID
        End Get
        Set(
            ByVal value As Guid)
            If value <> m_objEntityID Then
                Dim objOldValue As Guid = m_objEntityID

                ' Set the value
                m_objEntityID = value
                OnPropertyChanged("EntityID", objOldValue)
            End If
        End Set
    End Property

    Public ReadOnly Property Entity As Entity
        Get

            Return ParentSpec.CacheAccessor.Read(Of Entity)(GetEntityKey(Of Entity)(m_objEntityID))
        End Get
    End Property

#End Region

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Check for null values and compare run-time types.
        If obj Is Nothing Then
            Return False
        End If
        ' When the run-time types differ, such as with a derived type, the result comes from the
        ' base class's Equals rather than from False.
        If obj.[GetType]() <> Me.[GetType]() Then
            Return MyBase.Equals(obj)
        End If

        Dim p As SpaceEntityLinkInfo = DirectCast(obj, SpaceEntityLinkInfo)
        Return (System.[Object].Equals(Me.SpaceID, p.SpaceID) And System.[Object].Equals(Me.EntityID, p.EntityID))
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR is symmetric, so a link with ids (A, B) hashes the same as one with (B, A); Equals
        ' still tells them apart because it compares each field to its counterpart.
        Return Me.SpaceID.GetHashCode() Xor Me.EntityID.GetHashCode()
    End Function

#Region "MultiplayerObjects"

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The key is the hash of a string such as "SpaceEntityLinkInfo|<space guid>|<entity
            ' guid>", so any two links with the same pair of ids get the same key.
            Return (Me.GetType.Name & "|" & Me.SpaceID.ToString & "|" & Me.EntityID.ToString).GetHashCode()
        End Get
    End Property
#End Region
End Class
