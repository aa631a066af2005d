Partial Public Class CacheAccessor

    ''' <summary>
    ''' Puts the keywords a report lists in the cache, with the clauses that hold them and those
    ''' clauses' classification items.
    ''' </summary>
    Private Sub PrimeKeywordsAndParentEntitiesForReport(ByVal lstKeywords As IEnumerable(Of Keyword), ByVal conn As IDbConnection, ByVal replaceExistingObject As Boolean)
        ' Only keywords with a parent clause count, and Distinct fetches each clause once. For
        ' example, five keywords in two clauses give two IDs.
        Dim lstParentIDs As List(Of Guid) = lstKeywords.Where(Function(k) k.ParentEntityID.HasValue).Select(Function(k) k.ParentEntityID.Value).Distinct().ToList()
        ' The repository is not opened when no keyword has a parent.
        If lstParentIDs.Any() Then
            Using objRepository As New EntityRepository(_objSpec, conn)
                For Each objEntity As Entity In objRepository.GetByEntityIds(lstParentIDs)
                    objEntity.ParentSpec = _objSpec
                    objEntity.IsPersisted = True
                    Me.AddToCache(Of Entity)(objEntity.EntityKey, objEntity, replaceExistingObject)
                    CacheEntityClassificationItem(conn, objEntity, False)
                Next
            End Using
        End If

        ' Every keyword gets the spec and the persisted flag. Only keywords not in the save queue
        ' are added to the cache.
        For Each objKeyword As Keyword In lstKeywords
            objKeyword.ParentSpec = _objSpec
            objKeyword.IsPersisted = True
            If Not objKeyword.IsInSaveQueue Then Me.AddToCache(Of Keyword)(objKeyword.EntityKey, objKeyword, replaceExistingObject)
        Next
    End Sub

    ''' <summary>
    ''' Loads the clauses of a work section (those classified under its notation) with their
    ''' classification items, keywords and the section's validate actions, and checks them out.
    ''' </summary>
    Private Sub LoadWorkSectionIntoCache(ByVal conn As IDbConnection, ByVal objWorkSection As ClassificationItem, ByVal shouldCheckout As Boolean)
        _ProgressTitle = String.Format("Opening {0} {1}", objWorkSection.CAWSNotation, objWorkSection.Title)
        Dim lstEntities As New List(Of Entity)

        Using objRepository As New EntityRepository(_objSpec, conn)
            ' ToList runs the query inside the Using. This way the repository can be disposed, and
            ' the list reused later for checkout.
            lstEntities = objRepository.GetByNotation(objWorkSection.Notation & "%").ToList()
        End Using

        For Each objEntity As Entity In lstEntities
            objEntity.ParentSpec = _objSpec
            objEntity.IsPersisted = True
            ' True replaces any cached copy of the clause with the one just read.
            Me.AddToCache(Of Entity)(objEntity.EntityKey, objEntity, True)
            CacheEntityClassificationItem(conn, objEntity, False)
            CacheKeywordsForEntity(conn, objEntity, False)
            ' Cancellation is checked after each clause. Returning skips the validate actions and
            ' the checkout, so a cancelled open checks nothing out, while clauses cached so far
            ' stay in the cache.
            If _objListener IsNot Nothing AndAlso _objListener.Worker.CancellationPending Then _hasCancelled = True
            If _hasCancelled Then Exit Sub
        Next

        CacheValidateActionsForSystemPrelim(conn, objWorkSection.ClassificationItemID, False)

        If shouldCheckout Then
            ClassificationItem.CheckoutWorkSection(objWorkSection)
            ' Excluded clauses are not checked out.
            Entity.CheckoutEntities(lstEntities.Where(Function(e) Not e.IsExcluded).ToList(), _objSpec)
        End If
    End Sub

    ''' <summary>
    ''' Loads a schedule's links and the clauses they link, with their keywords, and checks the
    ''' schedule and its clauses out.
    ''' </summary>
    Private Sub LoadScheduleIntoCache(ByVal conn As IDbConnection, ByVal objSchedule As Schedule)
        _ProgressTitle = String.Format("Opening {0}", objSchedule.Title)
        Dim objScheduleID As Guid = objSchedule.ScheduleID
        ' Only this schedule's links are loaded. The ID is copied to a local so the lambda
        ' compares against a plain Guid.
        PrimeCacheUsingRepository(Of ScheduleLinkInfo)(conn, False, Function(l) l.ScheduleID = objScheduleID)

        Dim lstEntities As New List(Of Entity)
        ' The links are read back from the cache. Distinct handles a clause linked more than once
        ' in one pass.
        Dim lstEntityIDs As List(Of Guid) = Read(Of ScheduleLinkInfo)().Where(Function(l) l.ScheduleID = objScheduleID).Select(Function(l) l.EntityID).Distinct().ToList()
        For Each objEntityID As Guid In lstEntityIDs
            ' The spec's existing clause is used first, and the repository is asked only on a
            ' miss. A clause found in neither place is skipped and not checked out.
            Dim objEntity As Entity = _objSpec.GetEntityByID(objEntityID)
            If objEntity Is Nothing Then
                Using objRepository As New EntityRepository(_objSpec, conn)
                    objEntity = objRepository.Get(objEntityID)
                End Using
                If objEntity Is Nothing Then Continue For
                objEntity.ParentSpec = _objSpec
                objEntity.IsPersisted = True
                Me.AddToCache(Of Entity)(objEntity.EntityKey, objEntity, True)
            End If
            CacheEntityClassificationItem(conn, objEntity, False)
            CacheKeywordsForEntity(conn, objEntity, False)
            lstEntities.Add(objEntity)
            If _objListener IsNot Nothing AndAlso _objListener.Worker.CancellationPending Then _hasCancelled = True
            ' A cancel returns before CheckoutSchedule, so the schedule is not checked out.
            If _hasCancelled Then Exit Sub
        Next

        ' Only the clauses actually found are checked out with the schedule.
        Schedule.CheckoutSchedule(objSchedule, lstEntities)
    End Sub

End Class
