' Links a source document to an entity, with an optional parent entity ID and level, all held as
' IDs whose setters raise change notifications. SourceDocumentLink looks in the specification's
' cache first; on a miss it loads the document through SourceDocumentRepository and caches it, so
' only the first read after a miss touches the database. EntityLink reads only from the cache.
' Identity is the EntityID and SourceID pair, shared by Equals, GetHashCode and EntityKey.
Imports DorvaBex.Factories

Public Class SourceDocumentEntityLinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objSourceID As Guid
    Private m_objEntityID As Guid
    Private m_objParentEntityID As Nullable(Of Guid)
    Private m_intLevel As Nullable(Of Integer)

    Public Property SourceID As Guid
        Get
            Return m_objSourceID
        End Get
        Set(value As Guid)
            If (value <> m_objSourceID) Then
                Dim objOldValue As Guid = m_objSourceID
                m_objSourceID = value
                OnPropertyChanged("SourceID", objOldValue)
            End If
        End Set
    End Property

    Public ReadOnly Property SourceDocumentLink() As SourceDocument
        Get
            ' Scans the cached documents for a matching SourceID rather than looking up a key.
            Dim objSourceDocument = Me.ParentSpec.CacheAccessor.Read(Of SourceDocument)().Where(Function(sd) sd.SourceID = m_objSourceID).FirstOrDefault
            If objSourceDocument Is Nothing Then
                Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.ParentSpec.URL)
                    ' A probe object carrying only the SourceID is what the repository's Get
                    ' receives to find the row.
                    Dim objSourceDocDB As New SourceDocument
                    With objSourceDocDB
                        .SourceID = m_objSourceID
                    End With

                    conn.Open()


                    Using rep = New SourceDocumentRepository(Me.ParentSpec, conn)
                        objSourceDocument = rep.Get(objSourceDocDB)
                        ' If Get returns Nothing, there is nothing to cache.
                        If objSourceDocument Is Nothing Then Return Nothing
                        ' The loaded document is bound to this link's specification before it goes
                        ' into the cache.
                        objSourceDocument.ParentSpec = Me.m_objParentSpec
                    End Using

                    conn.Close()
                    ' Added after the connection closes, so the next read finds it in the scan
                    ' above and skips the database.
                    ParentSpec.CacheAccessor.Add(Of SourceDocument)(objSourceDocument.EntityKey, objSourceDocument, True)
                End Using
            End If
            Return objSourceDocument
        End Get
    End Property

    Public Property EntityID As Guid
        Get
            Return m_objEntityID
        End Get
        Set(value As Guid)
            If (value <> m_objEntityID) Then
                Dim objOldValue As Guid = m_objEntityID
                m_objEntityID = value
                OnPropertyChanged("EntityID", objOldValue)
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property EntityLink() As Entity
        Get
            ' First throws InvalidOperationException when no cached entity has this EntityID, so
            ' the entity must be in the cache before this is read.
            Return Me.ParentSpec.CacheAccessor.Read(Of Entity).Where(Function(e) e.EntityID = m_objEntityID).First()
        End Get
    End Property

    Public Property ParentEntityID As Nullable(Of Guid)
        Get
            Return m_objParentEntityID
        End Get
        Set(value As Nullable(Of Guid))
            ' Nullable.Equals treats two Nothings as equal and Nothing against a value as a
            ' change, which <> on nullables would not report. Level below follows the same rule.
            If Not m_objParentEntityID.Equals(value) Then
                Dim objOldValue = m_objParentEntityID
                m_objParentEntityID = value
                OnPropertyChanged("ParentEntityID", objOldValue)
            End If
        End Set
    End Property

    Public Property Level As Nullable(Of Integer)
        Get
            Return m_intLevel
        End Get
        Set(value As Nullable(Of Integer))
            If Not m_intLevel.Equals(value) Then
                Dim objOldValue = m_intLevel
                m_intLevel = value
                OnPropertyChanged("Level", objOldValue)
            End If
        End Set
    End Property


    Public Shared Function CreateSourceDocumentEntityLinkInfo(objEntity As Entity, objSourceDocument As SourceDocument) _
                                          As SourceDocumentEntityLinkInfo
        Dim objSourceDocumentEntityLinkInfo As New SourceDocumentEntityLinkInfo()
        With objSourceDocumentEntityLinkInfo
            ' ParentSpec comes from the source document. Only the two IDs are copied, leaving
            ' ParentEntityID and Level as Nothing.
            .ParentSpec = objSourceDocument.ParentSpec
            .EntityID = objEntity.EntityID
            .SourceID = objSourceDocument.SourceID
        End With
        Return objSourceDocumentEntityLinkInfo
    End Function


    Public Sub RaiseNotification(NotificationType As String)
        Dim objHash As New Hashtable()
        objHash.Add("Specification", Me.ParentSpec)
        ' The payload carries the specification, the source document ID and the entity ID, the
        ' last under the key "ParentSystems". It is posted under the topic
        ' "SourceDocumentLinkInfoDataMapper.Add".
        objHash.Add("SourceDocument", Me.SourceID)
        objHash.Add("ParentSystems", Me.EntityID)
        NotificationCentre.DefaultCentre().PostNotification("SourceDocumentLinkInfoDataMapper.Add",
                                                           Me, objHash)
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If obj.[GetType]() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim other = DirectCast(obj, SourceDocumentEntityLinkInfo)
        Return Object.Equals(Me.EntityID, other.EntityID) And Object.Equals(Me.SourceID, other.SourceID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Xor of the two ID hashes; links that are equal always hash alike, because Equals
        ' compares the same pair.
        Return Me.EntityID.GetHashCode() Xor Me.SourceID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            Return (Me.GetType().Name & "|" & EntityID.ToString() & "|" & SourceID.ToString()).GetHashCode()
        End Get
    End Property
End Class
