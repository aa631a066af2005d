' Partial part of Entity that walks its relationships (child and parent entities, keywords,
' classification items, documents, drawings) and checks an entity in along with its children. Most
' lookups read a whole collection from ParentSpec.CacheAccessor and filter it by EntityID or
' parent match. Descendants and titles also query the database through EntityRepository on a
' short-lived connection. The recursive walks share a dictionary of visited entities so each one
' is expanded only once. Check-in builds checkout items through ParentSpec.MultiplayerManager,
' sends them together, and copies the returned lock state back onto each entity.
Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable
    Implements IHasUserGuidance

#Region "Public Methods"

    Public Sub Checkin()
        ' Nothing happens when no user is logged in. A system outline collects its children from
        ' the parent-system link table. Other types collect them by spidering keyword links.
        Try
            Dim userId = UserUtility.LoggedInUserID
            If Not String.IsNullOrEmpty(userId) Then
                Dim entities As List(Of Entity)
                If Me.Type = enumEntityType.SystemOutline Then
                    entities = GetChildEntitiesViaLinkTable().ToList()
                Else
                    entities = GetChildEntities(True).ToList()
                End If

                ' This entity is put at the front only when the child list does not already hold
                ' it, so one check-in call covers the entity and all of its children.
                If Not entities.Where(Function(e) e.EntityID = Me.EntityID).Any() Then
                    entities.Insert(0, Me)
                End If

                Dim items As New List(Of QUAVOVEXMultiplayerManager.ICheckoutItem)

                For Each entity In entities
                    items.Add(ParentSpec.MultiplayerManager.CreateCheckoutItem(entity.EntityID, entity.Notation))
                Next

                ' DoCheckin returns the item list that replaces the one sent. Later lookups by
                ' EntityId use First, which throws InvalidOperationException when no returned item
                ' carries that entity's ID.
                items = ParentSpec.MultiplayerManager.DoCheckin(items, False).ToList()

                If entities.Any() Then
                    Dim idx As Integer = 0
                    ' The loop walks a snapshot array while idx tracks the matching position in
                    ' the live list.
                    For Each entity In entities.ToArray()
                        Dim binaryFileItem = items.Where(Function(i) i.EntityId = entity.EntityID).First()
                        ' Position 0 updates this instance's own checkout fields. Every later
                        ' position updates the entity at that index of the list.
                        If idx = 0 Then
                            CheckedOutTime = binaryFileItem.LastModified
                            CheckedOutUserId = binaryFileItem.User
                            CheckedOutMachine = binaryFileItem.MachineName
                            CheckedOutLockCount = binaryFileItem.LockCount
                        Else
                            entities(idx).CheckedOutTime = binaryFileItem.LastModified
                            entities(idx).CheckedOutUserId = binaryFileItem.User
                            entities(idx).CheckedOutMachine = binaryFileItem.MachineName
                            entities(idx).CheckedOutLockCount = binaryFileItem.LockCount
                        End If

                        idx += 1
                    Next
                End If
            End If
        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
    End Sub

    Public Sub RemoveReclassifiedRelatedEntity(ByVal objEntityID As System.Guid)
        ' The related-entity dictionary is keyed by the Guid's string form. An empty Guid or an
        ' unloaded dictionary is ignored, and an ID that is absent causes no error.
        If objEntityID <> System.Guid.Empty Then
            If m_objRelatedEntities IsNot Nothing Then
                If m_objRelatedEntities.ContainsKey(objEntityID.ToString) Then
                    m_objRelatedEntities.Remove(objEntityID.ToString)
                End If
            End If
        End If
    End Sub

    Public Function GetKeywordByID(objKeywordID As Guid) As Keyword

        ' The Guid is turned into the cache's Int32 key before the read. Unlike GetEntityByID, any
        ' failure here propagates to the caller.
        Dim key As Int32 = GetEntityKey(Of Keyword)(objKeywordID)
        Return ParentSpec.CacheAccessor.Read(Of Keyword)(key)

    End Function


    Public Function GetEntityByID(objEntityID As Guid) As Entity
        Try
            ' Any failure, whether in the key lookup or the cache read, is swallowed and the
            ' method returns Nothing.
            Dim key As Int32 = GetEntityKey(Of Entity)(objEntityID)
            Return ParentSpec.CacheAccessor.Read(Of Entity)(key)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' If the entity is a "Type" 0 entity which contains a type 3 sub-system, return true; otherwise, returns false.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsSuperSystem() As Boolean
        Try
            ' A Level is a super system when it has a direct Outline child, or when one of its
            ' SystemOutline children has a child whose ParentSystem is of type SuperSystem. An
            ' Outline qualifies when it has any child that is not a Section. Every other type
            ' returns False, and errors are logged and also give False.
            Select Case Me.Type
                Case enumEntityType.Level
                    If GetChildEntities(False).Where(Function(e) e.Type = enumEntityType.Outline).Any Then
                        Return True
                    Else
                        For Each systemOutlineChildEntity In GetChildEntities(False).Where(Function(e) e.Type = enumEntityType.SystemOutline).Select(Function(e) e).ToList
                            If systemOutlineChildEntity.GetChildEntities(False).Where(Function(e) e.ParentSystem.SystemType = enumSystemType.SuperSystem).Any Then
                                Return True
                            End If
                        Next
                    End If
                Case enumEntityType.Outline
                    If GetChildEntities(False).Where(Function(e) e.Type <> enumEntityType.Section).Any Then
                        Return True
                    End If
            End Select
            Return False
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(ex)
            Return False
        End Try

    End Function

    Function AddToBinary(ByVal parentEntity As Guid, checkout As Boolean, Optional suffix As String = Nothing) As IQueryable(Of QUAVOVEXMultiplayerManager.ICheckoutItem)
        ' Forwards this entity's ID and notation, together with the given parent ID, suffix and
        ' checkout flag, to the multiplayer manager's AddClause. It returns the resulting checkout
        ' items.
        Return ParentSpec.MultiplayerManager.AddClause(EntityID, parentEntity, Notation, suffix, checkout)
    End Function

    Public ReadOnly Property IsCheckedOutToCurrentUser As Boolean
        Get
            ' The checkout information is refreshed before it is tested, so the answer reflects
            ' current lock state rather than stale fields.
            UpdateCheckedOutInformation()
            ' The result is True when no machine is recorded, or when the lock is on this machine
            ' with no user recorded, or when the recorded user is the logged-in user.
            If (Me.CheckedOutMachine Is Nothing) OrElse (Me.CheckedOutMachine = System.Environment.MachineName AndAlso Me.CheckedOutUserId Is Nothing) OrElse (Me.CheckedOutUserId = UserUtility.LoggedInUserID) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns a list of all linked items to an Entity IF, the linked items are Entities then the links
    ''' to those Entities are explored.
    ''' </summary>
    ''' <remarks>
    ''' This method was added to enable the ability to add a lock to child entities based on the parent from
    ''' the Exclusion Page.
    ''' </remarks>
    Public Function GetLinkedItemsSpidered(Optional ByVal getChildEntitiesViaLinkTable As Boolean = True) As List(Of QUAVOVEXSpecObject)
        Try
            Dim objCachedItems As New List(Of QUAVOVEXSpecObject)
            Dim objRelatedEntities As List(Of Entity)
            If getChildEntitiesViaLinkTable Then
                objRelatedEntities = Me.GetChildEntitiesViaLinkTable.ToList
            Else
                objRelatedEntities = GetChildEntities(True).ToList
            End If
            ' This entity is inserted at the front unconditionally. If it also appears among its
            ' children it is processed twice, and the final Distinct removes the repeats.
            objRelatedEntities.Insert(0, Me)
            For Each objEntity As Entity In objRelatedEntities
                ' This entity's own links skip parent-keyword links, while its children's links
                ' include them. Parent-system links are skipped for every entity.
                If objEntity.EntityID = Me.EntityID Then
                    objCachedItems.AddRange(objEntity.GetLinkedItems(ignoreKeywordLinks:=True, ignoreParentSystemLinks:=True))
                Else
                    objCachedItems.AddRange(objEntity.GetLinkedItems(ignoreKeywordLinks:=False, ignoreParentSystemLinks:=True))
                End If
            Next
            Return objCachedItems.Distinct.ToList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <param name="ignoreKeywordLinks">When true will return only "Parent System" keyword links.  When false will return all keyword links for the associated system.</param>
    ''' <remarks>When parent keyword data is being lost to links being lost, this method is the place to look.</remarks>
    Public Function GetLinkedItems(Optional ByVal ignoreKeywordLinks As Boolean = False, Optional ignoreParentSystemLinks As Boolean = False) As List(Of QUAVOVEXSpecObject)
        Dim objCachedItems As New List(Of QUAVOVEXSpecObject)
        ' The list always starts with the entity itself. Optional groups are added only when their
        ' ignore flag is False, and Distinct removes objects reached by more than one path.
        objCachedItems.Add(Me)
        objCachedItems.AddRange(Me.GetClassificationItemsTraversed())
        objCachedItems.AddRange(GetClassificationItemLinks())
        objCachedItems.AddRange(Me.GetAllKeywords)
        If Not ignoreKeywordLinks Then
            objCachedItems.AddRange(Me.GetParentKeywordLinks)
        End If
        If Not ignoreParentSystemLinks Then
            objCachedItems.AddRange(Me.GetParentSystemLinks)
        End If

        objCachedItems.AddRange(GetExternalDocuments())
        objCachedItems.AddRange(GetSourceDocumentLinks())
        objCachedItems.AddRange(GetSourceDocuments())
        objCachedItems.AddRange(GetDrawingsAndDocumentLinks())
        objCachedItems.AddRange(GetSpaces)
        Return objCachedItems.Distinct.ToList
    End Function

    Public Function GetDrawingsAndDocumentLinks() As List(Of DrawingAndDocumentLinkInfo)
        Dim allKeywords = GetAllKeywords()
        Dim drawingsAndDocLinks As New List(Of DrawingAndDocumentLinkInfo)
        ' For each keyword, the whole link cache is scanned, so the cost grows with the number of
        ' keywords times the number of links. A link is kept only when its drawing or its document
        ' exists and is not deleted.
        For Each kw In allKeywords
            drawingsAndDocLinks.AddRange(ParentSpec.CacheAccessor.Read(Of DrawingAndDocumentLinkInfo)().Where(Function(l) l.Keyword IsNot Nothing AndAlso l.Keyword.KeywordID = kw.KeywordID AndAlso ((l.Drawing IsNot Nothing AndAlso Not l.Drawing.IsDeleted) OrElse (l.Document IsNot Nothing AndAlso Not l.Document.IsDeleted))).Select(Function(l) l).ToList())
        Next
        Return drawingsAndDocLinks
    End Function

    Public Function GetParentEntities() As Entity()
        ' Matching uses reference identity (Is Me), not EntityID, so only links holding this exact
        ' instance count. Only keywords flagged IsParentSystem contribute their ParentEntity.
        Dim entities = ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)().Where(Function(link) link.Entity Is Me AndAlso link.Keyword.IsParentSystem).Select(Function(l) l.Keyword.ParentEntity).ToList()
        Return entities.ToArray
    End Function

    ''' <summary>
    ''' Obsolete with the error flag set to True, so any call site fails to compile.
    ''' </summary>
    <Obsolete("verify this not being used", True)>
    Public Function GetParentSystemsFromDB(parentEntityToIgnore As Guid) As Entity()

        Dim objParentSystems As List(Of Entity)
        Using connection = DorvaBex.Factories.ConnectionFactory.GetIDBConnection(ParentSpec.URL)
            connection.Open()
            Using repo As New EntityRepository(ParentSpec, connection)
                objParentSystems = repo.GetParentSystems(Me.EntityID)
            End Using
            connection.Close()
        End Using

        Return objParentSystems.ToArray
    End Function

    Public Function GetParentAndChildEntites() As List(Of Entity)
        Dim childEntities = GetChildEntitiesViaLinkTable.ToList
        ' The result always has this entity at index 0, followed by its link-table children.
        childEntities.Insert(0, Me)
        Return childEntities
    End Function

    Public Function GetChildEntities(Optional ByVal bSpiderChildren As Boolean = False) As Entity()
        ' When spidering, SpiderEntity fills the list starting from this entity with a fresh
        ' visited dictionary. Otherwise only direct children are returned: entities on keyword
        ' links whose keyword EntityMatchesParent this entity.
        If bSpiderChildren = True Then
            Dim parentEntities As New List(Of Entity)
            Dim entitiesParsed As New Dictionary(Of Guid, Entity)
            SpiderEntity(Me, parentEntities, entitiesParsed, 0, 0, True)
            Return parentEntities.ToArray()
        End If
        Return ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)().Where(Function(link) link.Keyword.EntityMatchesParent(Me)).Select(Function(l) l.Entity).ToArray()
    End Function

    Public Function GetDescendantEntities() As List(Of Entity)
        Dim storedDescendantEntities As List(Of Entity)

        Using connection = DorvaBex.Factories.ConnectionFactory.GetIDBConnection(ParentSpec.URL)
            connection.Open()
            Using repo As New EntityRepository(ParentSpec, connection)
                storedDescendantEntities = repo.GetAllDescendentEntities(Me.EntityID)
            End Using
            connection.Close()
        End Using

        Dim checkedOutDescendantEntities = GetCheckedOutDescendantEntities()

        ' Checked-out descendants found in the cache come first, and database descendants follow.
        ' Union drops entries equal to ones already present.
        Return checkedOutDescendantEntities.Union(storedDescendantEntities).ToList()
    End Function

    Private Function GetCheckedOutDescendantEntities() As List(Of Entity)

        ' This is a breadth-first walk over child IDs, one generation per pass of the While loop.
        Dim parentEntityIds As New List(Of System.Guid) From {Me.EntityID}
        Dim descendantIds As List(Of System.Guid)
        Dim addedEntityIds As New List(Of System.Guid)

        While parentEntityIds.Any()
            descendantIds = New List(Of Guid)
            For Each id In parentEntityIds
                Dim childIds = GetChildEntityIds(id)

                For Each c In childIds

                    ' addedEntityIds stops an ID from being expanded twice, so cycles end. For
                    ' example, if Me has children A and B and A has children B and C, the first
                    ' pass yields {A, B} and the second pass adds only C.
                    If Not addedEntityIds.Contains(c) Then
                        addedEntityIds.Add(c)
                        descendantIds.Add(c)
                    End If

                Next
            Next

            ' The loop ends once a pass finds no new IDs.
            parentEntityIds = descendantIds

        End While

        Dim descendantEntities = ParentSpec.CacheAccessor.Read(Of Entity)().Where(Function(e) addedEntityIds.Contains(e.EntityID)).ToList()

        ' Only multiplayer items whose ActionType converts to 2 are kept. A descendant is returned
        ' only if one of those items carries its EntityId.
        Dim checkedOutItems = ParentSpec.MultiplayerManager.GetItems().Where(Function(c) CInt(c.ActionType) = 2)

        Return descendantEntities.Where(Function(e) checkedOutItems.Any(Function(i) i.EntityId = e.EntityID)).Distinct.ToList()

    End Function

    ''' <summary>
    ''' Returns all children for the passed in parent entity.
    ''' </summary>
    Private Function GetChildEntityIds(ByVal parentEntityId As Guid) As List(Of Guid)
        'Spider the entities and get all the children for the given parent entities
        Dim childEntities = ParentSpec.CacheAccessor.Read(Of Entity).Join(ParentSpec.CacheAccessor.Read(Of Keyword),
                                    Function(en) en.EntityTitleKeywordID,
                                    Function(k) k.KeywordID,
                                    Function(en, k) New With {.Entity = en, .Keyword = k}).Join(ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo),
                                    Function(k) k.Keyword.KeywordID,
                                    Function(kl) kl.Keyword.KeywordID,
                                    Function(k, kl) New With {.Keyword = k, .KeywordLink = kl}).Join(ParentSpec.CacheAccessor.Read(Of Entity),
                                    Function(kLink) kLink.KeywordLink.Entity.ParentEntityID,
                                    Function(en) en.EntityID,
                                    Function(kl, en) New With {.KeywordLink = kl, .Entity = en}).Where(Function(e) e.KeywordLink.Keyword.Keyword.EntityMatchesParent(parentEntityId)).Select(Function(e) (e.Entity)).ToList()

        ' The join pairs each entity with its title keyword, then with the keyword links on that
        ' keyword, then with the entity whose ID equals the linked entity's ParentEntityID. Rows
        ' are kept where the keyword matches the given parent, and the IDs of that last entity are
        ' returned. Repeats are possible, and the caller filters them.
        Return childEntities.Select(Function(e) e.EntityID).ToList()

    End Function

    ''' <summary>
    ''' This method returns all the entities that have a parent entity link to this entity.
    ''' </summary>
    Public Function GetChildEntitiesViaLinkTable() As Entity()
        ' Looks in the parent-system link table for links whose ParentEntity is this entity and
        ' returns the child side of each link.
        Return ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().Where(Function(l) l.ParentEntity.EntityID = Me.EntityID).Select(Function(li) li.Entity).ToArray

    End Function

    Public Function GetParentSystemIDs() As Guid()

        ' Reads the same table in the reverse direction: the IDs of parents on links whose child
        ' is this entity.
        Return ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().Where(Function(link) link.Entity.EntityID = Me.EntityID).Select(Function(link) link.ParentEntity.EntityID).ToArray

    End Function

    Public Function GetParentSystemIDsSpidered() As Guid()
        Dim parentEntities As New Dictionary(Of Guid, Entity)
        Dim entitiesParsed As New Dictionary(Of Guid, Entity)
        ' Only system-outline ancestors end up in the result, keyed by entity ID so each appears
        ' once.
        SpiderParentSystemIDs(Me, parentEntities, entitiesParsed)
        Return parentEntities.Keys.ToArray()
    End Function

    Private Shared Sub SpiderParentSystemIDs(ByVal objEntity As Entity, ByRef objParentSystems As Dictionary(Of Guid, Entity), ByRef objEntitiesParsed As Dictionary(Of System.Guid, Entity))
        'Find all the parent entities
        Dim parentEntities = objEntity.GetParentEntities()

        ' Each parent is visited at most once across the whole walk. A parent that is a system
        ' outline is recorded and the walk does not climb above it. Any other parent is recursed
        ' into so the climb continues upward.
        For Each childEntity As Entity In parentEntities
            'If this entity has already been parsed, don't do it again
            If objEntitiesParsed.ContainsKey(childEntity.EntityID) Then
                Continue For
            Else
                objEntitiesParsed.Add(childEntity.EntityID, childEntity)
            End If

            'The key components here are: Look for children that are system outlines, skip if already added, spider for all other entities
            If childEntity.Type = enumEntityType.SystemOutline AndAlso Not objParentSystems.ContainsKey(childEntity.EntityID) Then
                objParentSystems.Add(childEntity.EntityID, childEntity)
            Else
                SpiderParentSystemIDs(childEntity, objParentSystems, objEntitiesParsed)
            End If
        Next
    End Sub

    Public Function GetParentSystemLinks() As EntityParentSystemLinkInfo()

        ' Returns the link objects themselves for links where this entity is the child.
        Return ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().Where(Function(link) link.Entity.EntityID = Me.EntityID).Select(Function(link) (link)).ToArray

    End Function

    Public Shared Function GetEntityTitles(spec As Specification, entities As List(Of Entity)) As Dictionary(Of Guid, Tuple(Of String, String))
        Dim objEntities As New Dictionary(Of Guid, Tuple(Of String, String))
        ' All titles are fetched in one repository call for the whole ID list, keyed by entity ID.
        Dim entityIDs As List(Of Guid) = entities.Select(Function(entity) entity.EntityID).ToList()

        Using connection = DorvaBex.Factories.ConnectionFactory.GetIDBConnection(spec.URL)
            connection.Open()
            Using repo As New EntityRepository(spec, connection)
                objEntities = repo.GetEntityTitles(entityIDs)
            End Using
            connection.Close()
        End Using
        Return objEntities
    End Function

    Public Shared Function GetEntityTitle(spec As Specification, entityId As Guid) As Tuple(Of String, String)
        Dim objEntity As Tuple(Of String, String) = Nothing
        ' A separate connection is opened for each call. The result stays Nothing unless the
        ' repository returns a value.
        Using connection = DorvaBex.Factories.ConnectionFactory.GetIDBConnection(spec.URL)
            connection.Open()
            Using repo As New EntityRepository(spec, connection)
                objEntity = repo.GetEntityTitle(entityId)
            End Using
            connection.Close()
        End Using
        Return objEntity
    End Function

    ''' <summary>
    ''' Refreshes the IsExcluded flag for this Entity.
    ''' </summary>
    ''' <returns>True if any Entity was modified.</returns>
    Public Function RefreshExcludedFlag() As Boolean
        ' An entity that is already excluded is not refreshed. Otherwise the method reports
        ' whether the cache returned any modified entity.
        If Me.IsExcluded = False Then
            Return ParentSpec.CacheAccessor.RefreshEntityExcludedFlags(New List(Of Entity)({Me})).Any
        End If
        Return False
    End Function

    ''' <param name="entities">The entities for which to update the excluded flags appropriately.  Must be the collection used by the cache.</param>
    ''' <param name="spec">Used to update the cache with new excluded flag information.</param>
    ''' <returns>A list of reversions for Entities that were modified.</returns>
    Public Shared Function RefreshExcludedFlags(entities As List(Of Entity), spec As Specification) As List(Of Guid)
        Dim reversions As New List(Of Guid)
        ' We have entities that are not excluded but should be part of an entity that is excluded.  Specifically, loop entities were not excluded.
        If entities.Where(Function(e) e.IsExcluded = False).Any Then
            reversions = spec.CacheAccessor.RefreshEntityExcludedFlags(entities)
        End If
        Return reversions
    End Function

    Public Overridable Function GetClassificationItems() As ClassificationItem()

        ' Reads the classification-item link cache and returns the item on each link attached to
        ' this entity.
        Return ParentSpec.CacheAccessor.Read(Of ClassificationItemEntityLinkInfo)().Where(Function(link) link.Entity.EntityID = Me.EntityID).Select(Function(link) (link.ClassificationItem)).ToArray()

    End Function

    Public Function GetClassificationItemsTraversed() As List(Of ClassificationItem)
        Dim classItems As New List(Of ClassificationItem)
        ' Throws NullReferenceException if there is no primary classification item. The primary
        ' item is added here and again on the first pass of the loop.
        classItems.Add(Me.PrimaryClassificationItem)

        Dim classItem = Me.PrimaryClassificationItem
        ' The walk climbs parent links until it reaches an item with no parent, and that root is
        ' added after the loop. For example, primary P under Q under root R gives P, P, Q, R
        ' before deduplication.
        While classItem.ParentClassificationItemID.HasValue
            classItems.Add(classItem)
            classItem = classItem.ParentClassificationItem
        End While
        classItems.Add(classItem)

        'Remove any dupes.
        classItems = classItems.OrderBy(Function(c) c.GetHierarchicalNumber.ToString).Distinct.ToList

        Return classItems
    End Function

    Public Overridable Function GetClassificationItemLinks() As ClassificationItemEntityLinkInfo()
        ' Returns the link objects, rather than the classification items, for links attached to
        ' this entity's ID.
        Return ParentSpec.CacheAccessor.Read(Of ClassificationItemEntityLinkInfo)().Where(Function(link) link.Entity.EntityID = EntityID).Select(Function(li) (li)).ToArray()
    End Function

    Public Function GetAllKeywordLinks() As KeywordLinkInfo()
        ' Returns every keyword link whose entity has this entity's ID, with no filter on the type
        ' of keyword.
        Dim links = ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)().Where(Function(link) link.Entity.EntityID = EntityID).Select(Function(new_link) (new_link)).ToList()
        Return links.ToArray()
    End Function

#End Region

End Class
