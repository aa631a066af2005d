' Represents one link from a keyword to a child entity inside a specification, identified by the
' pair of parent keyword and child entity GUIDs. The ID setters record changes through
' OnPropertyChanged with the previous value. The navigation properties turn those IDs into objects
' by reading the specification's cache first and, on a miss, opening a connection from
' ConnectionFactory and loading through a repository. The child entity also supplies the parent
' system IDs used by Add and by both notifications, so ChildEntityID must point at a loadable
' entity before those run. Equality, hashing and the cache key all derive from the two IDs.
Imports DorvaBex.Factories

Public Class KeywordLinkInfo
    Inherits QUAVOVEXSpecObject

#Region "Members"
    ''' <summary>
    ''' Together with m_objChildEntityID this forms the link's identity for Equals, GetHashCode and
    ''' EntityKey, so changing either ID after the link is cached changes the key it would be found
    ''' under.
    ''' </summary>
    Private m_objParentKeywordID As Guid
    Private m_objChildEntityID As Guid
    Private m_bExcluded As Boolean
    Private m_strLinkTitle As String
    Private m_intSortOrder As System.Int32?
#End Region

#Region "Properties"

    Public Property ParentKeywordID() As Guid
        Get
            Return m_objParentKeywordID
        End Get
        Set(ByVal value As Guid)
            ' Only a real change is stored and announced; assigning the current GUID raises
            ' nothing, and the old value is handed to OnPropertyChanged alongside the property
            ' name.
            If Not value = m_objParentKeywordID Then
                Dim objOldParentSPID As Guid = m_objParentKeywordID
                m_objParentKeywordID = value
                OnPropertyChanged("ParentKeywordID", objOldParentSPID)
            End If
        End Set
    End Property

    Public ReadOnly Property ParentKeyword() As Keyword
        Get
            ' The read key comes from GetEntityKey while the write below uses the keyword's own
            ' EntityKey, so a later read only hits the cache if both give the same integer for
            ' this keyword.
            Dim key As Integer = GetEntityKey(Of Keyword)(m_objParentKeywordID)
            Dim objKeyword As Keyword = ParentSpec.CacheAccessor.Read(Of Keyword)(key)

            If Not objKeyword Is Nothing Then
                Return objKeyword
            End If

            If objKeyword Is Nothing Then
                ' On a cache miss a fresh connection to ParentSpec.URL is opened just for this
                ' lookup and disposed by the Using blocks; the loaded keyword is given this link's
                ' parent specification before it is cached.
                Using connection As IDbConnection = ConnectionFactory.GetIDBConnection(ParentSpec.URL)
                    connection.Open()

                    Using objRepository As New KeywordRepository(ParentSpec, connection)
                        objKeyword = objRepository.Get(m_objParentKeywordID)
                        objKeyword.ParentSpec = Me.m_objParentSpec
                    End Using

                    connection.Close()
                End Using
            End If

            If Not objKeyword Is Nothing Then
                ' Stores the loaded keyword so later reads of this property can be served from the
                ' cache instead of opening another connection.
                ParentSpec.CacheAccessor.Add(Of Keyword)(objKeyword.EntityKey, objKeyword, False)
            End If

            Return objKeyword
        End Get
    End Property

    Public Property ChildEntityID() As Guid
        Get
            Return m_objChildEntityID
        End Get
        Set(ByVal value As Guid)
            If Not value = m_objChildEntityID Then
                Dim objOldParentSPID As Guid = m_objChildEntityID
                m_objChildEntityID = value
                OnPropertyChanged("ChildEntityID", objOldParentSPID)
            End If
        End Set
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Public ReadOnly Property ChildEntity() As Entity
        Get
            ' Same cache-then-repository lookup as ParentKeyword, but the loaded entity is neither
            ' added to the cache nor given a ParentSpec here, so each cache miss opens a new
            ' connection.
            Dim key As Integer = GetEntityKey(Of Entity)(m_objChildEntityID)
            Dim objChildEntity As Entity = ParentSpec.CacheAccessor.Read(Of Entity)(key)

            If objChildEntity Is Nothing Then
                Using connection As IDbConnection = ConnectionFactory.GetIDBConnection(ParentSpec.URL)
                    connection.Open()

                    Using objRepository As New EntityRepository(ParentSpec, connection)
                        objChildEntity = objRepository.Get(m_objChildEntityID)
                    End Using

                    connection.Close()
                End Using
            End If

            Return objChildEntity
        End Get
    End Property

    ''' <summary>
    ''' Routes the base class's exclusion flag through Excluded, so changes made either way are
    ''' announced under the name Excluded.
    ''' </summary>
    Public Overrides Property IsExcluded() As Boolean
        Get
            Return Me.Excluded
        End Get
        Set(ByVal value As Boolean)
            Me.Excluded = value
        End Set
    End Property

    Public Property Excluded() As Boolean
        Get
            Return m_bExcluded
        End Get
        Set(ByVal value As Boolean)
            If Not value = m_bExcluded Then
                Dim blnOldValue As Boolean = m_bExcluded
                m_bExcluded = value
                OnPropertyChanged("Excluded", blnOldValue)
            End If
        End Set
    End Property

    Public Property LinkTitle() As String
        Get
            Return m_strLinkTitle
        End Get
        Set(ByVal value As String)
            ' VB string equality treats Nothing and an empty string as equal: setting "" while the
            ' title is Nothing raises nothing and the field stays Nothing.
            If Not value = m_strLinkTitle Then
                Dim strOldValue As String = m_strLinkTitle
                m_strLinkTitle = value
                OnPropertyChanged("LinkTitle", strOldValue)
            End If
        End Set
    End Property

    Public Property SortOrder() As System.Nullable(Of Integer)
        Get
            Return m_intSortOrder
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable.Equals covers the empty case: Nothing to 3 compares unequal and raises with
            ' old value Nothing, while Nothing to Nothing raises nothing.
            If Not m_intSortOrder.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Integer) = m_intSortOrder
                m_intSortOrder = value
                OnPropertyChanged("SortOrder", objOldVal)
            End If
        End Set
    End Property

#End Region

#Region "Factory Methods"

    Public Shared Function CreateKeywordLinkInfo( _
                            ByVal objParentKeyword As Keyword, _
                            ByVal objChildEntity As Entity) As KeywordLinkInfo

        ' Delegates with no title, which leaves LinkTitle as Nothing.
        Return KeywordLinkInfo.CreateKeywordLinkInfo(objParentKeyword, objChildEntity, Nothing)

    End Function

    Public Shared Function CreateKeywordLinkInfo( _
                            ByVal objParentKeyword As Keyword, _
                            ByVal objChildEntity As Entity, ByVal strLinkTitle As String) As KeywordLinkInfo

        Dim objSpIntrLnk As New KeywordLinkInfo

        ' ParentSpec comes from the keyword and is set before the IDs, so the link belongs to its
        ' keyword's specification. Setting Excluded to False on a new object matches the field's
        ' default and raises no change.
        objSpIntrLnk.ParentSpec = objParentKeyword.ParentSpec
        objSpIntrLnk.ParentKeywordID = objParentKeyword.KeywordID
        objSpIntrLnk.ChildEntityID = objChildEntity.EntityID
        objSpIntrLnk.Excluded = False

        If Not String.IsNullOrEmpty(strLinkTitle) Then
            objSpIntrLnk.LinkTitle = strLinkTitle
        End If

        Return objSpIntrLnk

    End Function

    Public Overrides Sub RaiseAddNotification()
        MyBase.RaiseAddNotification()

        Dim additionalInfo As New Hashtable
        additionalInfo.Add("Specification", Me.ParentSpec)
        ' Add notifications carry the child entity's spidered parent system IDs, the same set Add
        ' falls back to for editor IDs, whereas the delete notification uses GetParentSystemIDs.
        ' Reading ChildEntity here can reach the database on a cache miss.
        additionalInfo.Add("ParentSystems", Me.ChildEntity.GetParentSystemIDsSpidered())
        NotificationCentre.DefaultCentre.PostNotification("KeywordLinkInfoDataMapper.Add", Me, additionalInfo)
    End Sub

    Public Overrides Sub RaiseDeleteNotification(ByVal entityIds() As Guid)
        MyBase.RaiseDeleteNotification(entityIds)

        Dim additionalInfo As New Hashtable
        additionalInfo.Add("Specification", Me.ParentSpec)
        additionalInfo.Add("ParentSystems", Me.ChildEntity.GetParentSystemIDs())
        ' The IDs given to the delete are forwarded unchanged under Entities, next to the
        ' specification.
        additionalInfo.Add("Entities", entityIds)

        NotificationCentre.DefaultCentre.PostNotification("KeywordLinkInfoDataMapper.Remove", Me, additionalInfo)
    End Sub

#End Region

#Region "Add Method"

    Public Overrides Sub Add(Optional ByVal bSuppressNotification As Boolean = False, _
                             Optional ByVal objEditorIDs As List(Of Guid) = Nothing, _
                             Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        ' With no editor IDs from the caller, they default to the child entity's spidered parent
        ' system IDs; an explicit list, even an empty one, is passed through as is.
        If objEditorIDs Is Nothing Then objEditorIDs = ChildEntity.GetParentSystemIDsSpidered.ToList()
        MyBase.Add(bSuppressNotification, objEditorIDs, saveQueueItemType)
    End Sub

#End Region

#Region "Equals Override"

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' Objects of another type fall back to the base comparison; two KeywordLinkInfo instances
        ' compare by their ID pair, and And evaluates both comparisons.
        If obj.GetType() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim objTypedObj As KeywordLinkInfo = CType(obj, KeywordLinkInfo)
        Return (Equals(Me.ParentKeywordID, objTypedObj.ParentKeywordID) And _
                Equals(Me.ChildEntityID, objTypedObj.ChildEntityID))
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR of the two GUID hashes, so a link with parent and child IDs swapped hashes alike;
        ' Equals still tells the two apart.
        Return Me.ParentKeywordID.GetHashCode() Xor Me.ChildEntityID.GetHashCode()
    End Function

#End Region

#Region "Entity Key"

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' Key text is the type name, parent ID and child ID joined by bars, e.g.
            ' KeywordLinkInfo|<parent>|<child>, hashed to an Int32 for the cache.
            Dim strTemp As String = Me.GetType.Name & "|" & Me.ParentKeywordID.ToString() & "|" & Me.ChildEntityID.ToString()
            Return strTemp.GetHashCode()
        End Get
    End Property

#End Region

End Class
