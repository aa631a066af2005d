Imports System.Data.Objects
Imports LorviVan.Domain

Namespace Repositories
    Partial Public MustInherit Class EntityRepository

        ''' <summary>
        ''' Removes (or, unless bPhysicallyRemove, excludes) one entity: the keyword links that
        ''' point at it, its own keywords and the non-system entities they link to, and its
        ''' schedule links. Physical removal also deletes its other link rows and user guidance.
        ''' The lists collect the IDs touched; nothing is saved here.
        ''' </summary>
        Private Shared Function RemoveEntityAndChildren(ByVal objContext As emSpecification, ByVal objEntityID As Guid, ByVal objParentEntityID As Guid,
            ByRef objUniqueKeywords As Dictionary(Of Guid, Object), ByRef objEntitiesRemoved As List(Of Guid),
            ByRef objLinkedEntitiesToRemove As List(Of Guid), ByRef objLinkedSchedulesToRemove As List(Of Guid),
            ByRef objParentLinkedEntitiesRemoved As List(Of Guid), Optional ByVal bPhysicallyRemove As Boolean = False) As Boolean

            ' Marking the ID before any walking means that if the walk through the keywords leads
            ' back to this entity, that call returns at once instead of looping; a second call for
            ' the same ID does nothing and still reports True.
            If objEntitiesRemoved.Contains(objEntityID) Then Return True
            objEntitiesRemoved.Add(objEntityID)
            ' First throws when no entity has this ID, so a missing entity fails the whole removal
            ' rather than being skipped as it is in SpiderForEntitySortKey.
            Dim objEntity As Entity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).First

            'links from parent keywords to this entity
            If objEntity.LinkKeywordToEntities.IsLoaded = False Then objEntity.LinkKeywordToEntities.Load()
            ' ToArray takes a snapshot of the links, because deleting a link removes it from the
            ' live collection, which would break enumeration partway through the loop.
            For Each objLink As LinkKeywordToEntity In objEntity.LinkKeywordToEntities.ToArray
                If objLink.KeywordReference.IsLoaded = False Then objLink.KeywordReference.Load()
                If objLink.Keyword IsNot Nothing Then
                    ' The dictionary serves as a set of parent keyword IDs; the ContainsKey check
                    ' is needed because Add throws on a duplicate key when two links share a
                    ' parent keyword.
                    If Not objUniqueKeywords.ContainsKey(objLink.ParentKeywordID) Then objUniqueKeywords.Add(objLink.ParentKeywordID, Nothing)
                    ' The parent entity is recorded only if the keyword has one, and only once, so
                    ' callers get a list of distinct parents whose keywords lost a link.
                    If objLink.Keyword.ParentEntityID.HasValue AndAlso Not objParentLinkedEntitiesRemoved.Contains(objLink.Keyword.ParentEntityID.Value) Then
                        objParentLinkedEntitiesRemoved.Add(objLink.Keyword.ParentEntityID.Value)
                    End If
                End If
                ' Without physical removal, the link row is kept and only flagged as excluded.
                If bPhysicallyRemove Then objContext.DeleteObject(objLink) Else objLink.Excluded = True
            Next

            'own keywords and the entities they link to
            RemoveKeywords(objContext, objEntity, objUniqueKeywords, objEntitiesRemoved, objLinkedEntitiesToRemove, objLinkedSchedulesToRemove, bPhysicallyRemove)

            'schedule links
            If objEntity.LinkEntityToSchedules.IsLoaded = False Then objEntity.LinkEntityToSchedules.Load()
            For Each objScheduleLink As LinkEntityToSchedule In objEntity.LinkEntityToSchedules.ToArray
                ' Schedule IDs are appended without a duplicate check, so a schedule linked from
                ' several removed entities appears more than once.
                objLinkedSchedulesToRemove.Add(objScheduleLink.ScheduleID)
                If bPhysicallyRemove Then objContext.DeleteObject(objScheduleLink) Else objScheduleLink.Excluded = True
            Next

            If bPhysicallyRemove Then
                ' Rows from all six collections are gathered first and deleted afterwards, so no
                ' collection is changed while it is still being read.
                Dim lstRows As New List(Of Object)
                objEntity.LinkEntityToSourceDocuments.Load() : lstRows.AddRange(objEntity.LinkEntityToSourceDocuments)
                objEntity.LinkEntityToContracts.Load() : lstRows.AddRange(objEntity.LinkEntityToContracts)
                objEntity.LinkLabelToEntities.Load() : lstRows.AddRange(objEntity.LinkLabelToEntities)
                objEntity.LinkItemToCosts.Load() : lstRows.AddRange(objEntity.LinkItemToCosts)
                objEntity.LinkEntityToSelectionModes.Load() : lstRows.AddRange(objEntity.LinkEntityToSelectionModes)
                objEntity.UserGuidances.Load() : lstRows.AddRange(objEntity.UserGuidances)
                For Each objRow In lstRows
                    objContext.DeleteObject(objRow)
                Next
                ' Clear only breaks these relationships; the classification items and reports
                ' themselves remain, while the entity row is deleted on the next line.
                objEntity.ClassificationItems.Load() : objEntity.ClassificationItems.Clear()
                objEntity.Reports.Load() : objEntity.Reports.Clear()
                objContext.DeleteObject(objEntity)
            Else
                objEntity.Excluded = True
            End If
            ' Every path that does not throw returns True.
            Return True
        End Function

        ''' <summary>
        ''' Walks the tree below objEntityID in keyword and link order, as SpiderEntity does, until
        ''' it reaches objTargetEntityID, and returns that entity with its sort key in
        ''' objFound. objVisited holds the entities walked, so each is walked once.
        ''' </summary>
        Private Shared Sub SpiderForEntitySortKey(ByVal objContext As emSpecification, ByVal objEntityID As Guid, ByVal objTargetEntityID As Guid,
            ByRef objFound As KeyValuePair(Of String, Entity), ByRef objVisited As Dictionary(Of Guid, Entity),
            ByVal strSortKey As String, ByVal intLevel As Integer)

            ' A branch stops once the target has been found anywhere, when the entity was already
            ' walked, or when the depth passes RECURSE_LIMIT.
            If objFound.Key IsNot Nothing OrElse objVisited.ContainsKey(objEntityID) OrElse intLevel > RECURSE_LIMIT Then Exit Sub
            ' FirstOrDefault lets a link to a missing entity end only its own branch.
            Dim objEntity As Entity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).FirstOrDefault
            If objEntity Is Nothing Then Exit Sub
            ' The entity is marked as visited before the target test, so it is never revisited
            ' even when it is the target.
            objVisited.Add(objEntityID, objEntity)
            If objEntityID = objTargetEntityID Then
                objFound = New KeyValuePair(Of String, Entity)(strSortKey, objEntity)
                Exit Sub
            End If

            If objEntity.Keywords.IsLoaded = False Then objEntity.Keywords.Load()
            ' Keyword and link numbers count from 1 in SortOrder order; for example, the third
            ' link of the second keyword builds its child key from (strSortKey, 2, 3).
            Dim intKeywordNumber As Integer = 0
            For Each objKeyword As Keyword In objEntity.Keywords.OrderBy(Function(k) k.SortOrder)
                intKeywordNumber += 1
                If objKeyword.LinkKeywordToEntities.IsLoaded = False Then objKeyword.LinkKeywordToEntities.Load()
                Dim intLinkNumber As Integer = 0
                For Each objLink As LinkKeywordToEntity In objKeyword.LinkKeywordToEntities.OrderBy(Function(l) l.SortOrder)
                    intLinkNumber += 1
                    SpiderForEntitySortKey(objContext, objLink.ChildEntityID, objTargetEntityID, objFound, objVisited,
                                           GetSortKeyForLinkedEntity(strSortKey, intKeywordNumber, intLinkNumber, objKeyword), intLevel + 1)
                    ' Once a deeper call sets objFound, each level exits immediately, so the walk
                    ' ends without visiting later siblings.
                    If objFound.Key IsNot Nothing Then Exit Sub
                Next
            Next
        End Sub

    End Class
End Namespace
