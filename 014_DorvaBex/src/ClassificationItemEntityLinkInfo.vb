''' <summary>
''' Links a classification item to an entity by holding their two IDs and turning each into an
''' object on demand through the parent specification's cache. The factory copies both IDs plus the
''' entity's specification, and the two IDs together are the link's identity: Equals, GetHashCode
''' and EntityKey are all built from them. Looking up the entity falls back to a database read when
''' the cache misses, while looking up the classification item reads the cache alone.
''' </summary>
Public Class ClassificationItemEntityLinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objClassificationItemID As Guid
    Private m_objEntityID As Guid

    Public Property EntityID() As Guid
        Get
            Return m_objEntityID
        End Get
        Set(value As Guid)
            If (value <> m_objEntityID) Then
                Dim objOldValue = m_objEntityID
                m_objEntityID = value
            End If

        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property EntityLink As Entity
        Get
            ' Checks the cache first. On a miss it opens a connection to the specification's URL
            ' and loads the entity by ID through the repository, so the result is Nothing only if
            ' neither source has it.
            Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of Entity)(EntityID)
            Dim objEntityInCache As Entity = Me.ParentSpec.CacheAccessor.Read(Of Entity)(intKey)

            If objEntityInCache Is Nothing Then
                Using connection As IDbConnection = Factories.ConnectionFactory.GetIDBConnection(Me.ParentSpec.URL)
                    connection.Open()
                    Using objRep As New EntityRepository(Me.ParentSpec, connection)
                        Dim objEntityInDB = objRep.Get(EntityID)
                        objEntityInCache = objEntityInDB
                    End Using
                    connection.Close()
                End Using
            End If

            Return objEntityInCache
        End Get
    End Property

    Public Property ClassificationItemID() As Guid
        Get
            Return m_objClassificationItemID
        End Get
        Set(value As Guid)
            If value <> m_objClassificationItemID Then
                Dim guidOldValue As Guid = m_objClassificationItemID
                m_objClassificationItemID = value
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ClassificationItemLink As ClassificationItem
        Get
            ' This reads only the cache, so it returns whatever the cache holds for this key and
            ' never goes to the database.
            Dim key As Integer = GetEntityKey(Of ClassificationItem)(ClassificationItemID)
            Return ParentSpec.CacheAccessor.Read(Of ClassificationItem)(key)
        End Get
    End Property

    ''' <summary>
    ''' Both arguments must be non-null, and the new link takes its ParentSpec from the entity, not
    ''' from the classification item.
    ''' </summary>
    Public Shared Function CreateClassificationItemEntityLinkInfo(objClassificationItem As ClassificationItem, objEntity As Entity) As ClassificationItemEntityLinkInfo
        Dim result As New ClassificationItemEntityLinkInfo
        With result
            .ParentSpec = objEntity.ParentSpec
            .EntityID = objEntity.EntityID
            .ClassificationItemID = objClassificationItem.ClassificationItemID
        End With
        Return result
    End Function


    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' When the runtime types differ, including a subclass, the base comparison is used instead
        ' of the IDs.
        If obj.GetType IsNot Me.[GetType]() Then Return MyBase.Equals(obj)

        Dim other = DirectCast(obj, ClassificationItemEntityLinkInfo)
        Return Object.Equals(Me.ClassificationItemID, other.ClassificationItemID) _
           And Object.Equals(Me.EntityID, other.EntityID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR of the two ID hashes. Swapping the IDs gives the same hash, which is allowed because
        ' Equals still compares each ID in its own role.
        Return Me.ClassificationItemID.GetHashCode Xor Me.EntityID.GetHashCode
    End Function


    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The key is the type name, the classification item ID and the entity ID joined by
            ' pipes, so links with equal IDs share a key. Because the string is hashed, two
            ' different links can still collide.
            Dim str As String = [GetType]().Name & "|" & ClassificationItemID.ToString() & "|" & EntityID.ToString
            Return str.GetHashCode()
        End Get
    End Property
End Class
