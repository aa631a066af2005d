' Keeps an in-memory store of a spec's data objects, filled from the spec's data store, in two
' tiers: a committed cache and a pending add queue, each split by type and keyed by the integer
' entity key. Read looks in the add queue first, Commit moves non-provisional queued items into
' the cache, and Discard hands the queued keys to the save list and empties the queue. Each load
' opens a connection from the spec URL and calls PrimeCacheUsingRepository once per type. Loads
' that run as BackgroundWorker DoWork handlers report progress through a listener's Worker and
' poll CancellationPending. A cancel is recorded in _hasCancelled, which makes later repository
' loads do nothing; the handler then discards, and sometimes clears the cache, instead of
' committing.
Imports System.Threading
Imports DorvaBex.Factories
Imports QUAVOVEXMultiPlayerManager
Imports QUAVOVEXLogging

''' <summary>
''' A cache manager for access to data.  An instance of the cache manager is associated to a Spec
''' </summary>
''' <remarks></remarks>
Partial Public Class CacheAccessor
    ''' <summary>
    ''' Progress sink for the current worker load: its Worker gets every ReportProgress call and is
    ''' polled for CancellationPending. When Nothing, ReportProgressToUI reports nothing and returns
    ''' False, and PrimeCacheUsingRepository skips its per-row cancel check.
    ''' </summary>
    Private _objListener As ICacheProgress
    ''' <summary>
    ''' The spec which will be ultimately saved into its current store
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _objSpec As Specification
    ''' <summary>
    ''' Items which are pending addtion to the Specification's cache
    ''' </summary>
    ''' <remarks>Collection Key (datatype) Hash key (entity key), Value object</remarks>
    Private _objAddQueue As Dictionary(Of Type, Hashtable)
    ''' <summary>
    ''' Items which have been primed for edit when the spec was first opened
    ''' </summary>
    ''' <remarks>Collection Key (datatype) Hash key (entity key), Value object</remarks>
    Private _objCache As Dictionary(Of Type, Hashtable)

    ''' <summary>
    ''' Name of project being opened
    ''' </summary>
    ''' <remarks></remarks>
    Private _ProgressTitle As String


    ''' <summary>
    ''' Indicates if the message was cancelled
    ''' </summary>
    ''' <remarks>A cancelled load leaves this set, and its listener with it. The loads that run
    ''' outside a worker and can follow one reset both first, so that they read the store in
    ''' full.</remarks>
    Dim _hasCancelled As Boolean

#Region " Constructors "
    ''' <summary>
    ''' Both stores start empty and nothing is read until a Prime or Load method runs. _objSpec is
    ''' declared WithEvents, so assigning it here also connects PrimeCacheWithItems to the spec's
    ''' event of that name.
    ''' </summary>
    Public Sub New(ByVal objSpec As Specification)
        _objSpec = objSpec
        _objCache = New Dictionary(Of Type, Hashtable)
        _objAddQueue = New Dictionary(Of Type, Hashtable)
    End Sub
#End Region

#Region " Priming Cache "

    ''' <summary>
    ''' Creates an in-memory cache of QUAVOVEXSpecObject based off a spec model
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrimeCache(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Reset at the start of the worker so a cancel left from an earlier load doesn't make
        ' every repository load below return at once.
        _hasCancelled = False
        ' This handler receives the listener itself as e.Argument. Most other worker handlers here
        ' receive an array and read the listener from index 0.
        _objListener = CType(e.Argument, ICacheProgress)
        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Priming cache from data store " & _objSpec.URL)
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                PrimeCache(conn)

                ' On cancel the whole committed cache is emptied, not only the types loaded by
                ' this run, and the queued items go to the save list through Discard. Otherwise
                ' Commit moves whatever sits in the add queue into the cache.
                If _hasCancelled Then
                    e.Cancel = True
                    ClearCache()
                    Discard()
                Else
                    Commit()
                End If

                conn.Close()
            End Using
        Catch ex As Exception
            ' Failures are logged and passed on to the worker's caller; the cache keeps
            ' whatever had loaded.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("PrimeCache | {0}", ex.Message))
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Creates an in-memory cache of QUAVOVEXSpecObject based off a spec model
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrimeCache(ByVal conn As IDbConnection)
        ' Decimal set to Nothing starts at 0. It is passed ByRef to each ReportProgress, so the
        ' sections add up: Opening job 5, libraries 4 and Getting clauses 1 bring it to 10 before
        ' the clause phase starts.
        Dim value As Decimal = Nothing

        Dim actionText As String = "Getting"
        Dim tokenSource As CancellationTokenSource
        ' Each weight is a section's share of the progress bar. A section given a list and an
        ' action text splits its weight across the list items. A section given no action has its
        ' list replaced by weight-many copies of its key, each worth 1. So libraries 4 over 2
        ' source documents advances 2 per document.
        Dim careAboutDict As New Dictionary(Of String, Integer) From {
            {"Opening job", 5},
            {"libraries", 4},
            {"Getting clauses", 1},
            {"clauses", 80},
            {"Building job contents", 9}
        }

        ' Loaded before the first progress report with no cancel test in front of it. If a cancel
        ' is already pending, the per-row check inside stops this load after its first row.
        PrimeCacheUsingRepository(Of JobDetails)(conn)

        _ProgressTitle = String.Format("Opening {0} {1}", _objSpec.ProjectNumber, _objSpec.Title)

        ' No action text is passed, so this becomes five steps of 1%, each reading 'Opening
        ' job...'.
        ReportProgress(careAboutDict.First, New List(Of String) From {"Opening job"}, value)

        ' Each ReportProgress writes its cancel result into _hasCancelled. A cancel pressed during
        ' that section is therefore caught by the test that follows.
        If _hasCancelled Then Exit Sub

        PrimeCacheUsingRepository(Of Specification)(conn)
        PrimeCacheUsingRepository(Of SourceDocument)(conn)

        ' The titles drive the per-library messages, e.g. 'Getting libraries: 2 of 3 (title)'. The
        ' position comes from IndexOf, so two libraries with the same title both show the first
        ' one's number.
        Dim sourceDocNames As List(Of String) = Read(Of SourceDocument).Select(Function(f) f.Title).ToList

        ReportProgress(careAboutDict.Where(Function(f) f.Key = "libraries").FirstOrDefault, sourceDocNames, value, actionText)

        If _hasCancelled Then Exit Sub

        ReportProgress(careAboutDict.Where(Function(f) f.Key = "Getting clauses").FirstOrDefault, New List(Of String) From {"Getting clauses"}, value)

        If _hasCancelled Then Exit Sub

        ''  load universal keywords
        Using keywordRepo As New KeywordRepository(_objSpec, conn)
            ' Universal keywords are fetched directly, not through PrimeCacheUsingRepository. They
            ' get neither its cancel check nor its IsPersisted and ParentSpec setup, and they
            ' replace cached copies that are not queued for save.
            Dim universalKeywords As List(Of Keyword) = keywordRepo.GetUniversalKeywords()
            For Each universalKeyword As Keyword In universalKeywords
                AddToCache(Of Keyword)(universalKeyword.EntityKey, universalKeyword, True)
            Next
        End Using

        ' Preliminary entities are loaded even when excluded; every other entity must have
        ' Excluded False to be cached.
        PrimeCacheUsingRepository(Of Entity)(conn, predicate:=Function(f) TypeOf f Is PreliminaryEntity OrElse f.Excluded = False)
        If _hasCancelled Then Exit Sub

        ' The token only speeds the simulation up and does not stop it. Once it is cancelled, the
        ' sleep drops to zero and the remaining entities are reported at once.
        tokenSource = New CancellationTokenSource()
        Dim token As CancellationToken = tokenSource.Token

        ' The clause progress runs on a separate task while the rest of the types load on this
        ' thread. It spreads 80 points from the current value, e.g. from 10 to 90, over the cached
        ' entities sorted by Notation then Title. The entity list and the starting value are read
        ' when the task body runs.
        Dim simulatedProgress As New Task(Sub() SimulateProgressForPrimingEntities((From ent In Read(Of Entity)() Order By ent.Notation, ent.Title).ToList, token, value, 80))
        simulatedProgress.Start()

        ' From here on, once either thread records a cancel, every remaining repository call loads
        ' nothing, so no test is needed between them.
        PrimeCacheUsingRepository(Of Schedule)(conn)

        PrimeCacheUsingRepository(Of Classification)(conn)
        PrimeCacheUsingRepository(Of ClassificationItem)(conn)
        ' Replace is on for these links, so a row read now overwrites a cached entry with the same
        ' key unless that row is queued for save.
        PrimeCacheUsingRepository(Of ClassificationItemEntityLinkInfo)(conn, True)

        PrimeCacheUsingRepository(Of DrawingAndDocument)(conn)
        PrimeCacheUsingRepository(Of DrawingAndDocumentLinkInfo)(conn)

        PrimeCacheUsingRepository(Of Options)(conn)


        PrimeCacheUsingRepository(Of Label)(conn)
        PrimeCacheUsingRepository(Of Report)(conn)

        PrimeCacheUsingRepository(Of EntityReportLinkInfo)(conn)
        PrimeCacheUsingRepository(Of SourceDocumentCILinkInfo)(conn)
        PrimeCacheUsingRepository(Of SourceDocumentEntityLinkInfo)(conn)
        ' Only links not flagged excluded are kept, so excluded system memberships never reach the
        ' cache on open.
        PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn, predicate:=Function(f) f.IsExcluded = False)
        PrimeCacheUsingRepository(Of ScheduleLinkInfo)(conn)

        PrimeCacheUsingRepository(Of Space)(conn)
        PrimeCacheUsingRepository(Of SpaceEntityLinkInfo)(conn)

        PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn)
        PrimeCacheUsingRepository(Of UserGuidance)(conn)
        PrimeCacheUsingRepository(Of ManufacturerLinkInfo)(conn)
        PrimeCacheUsingRepository(Of LocalSuggestedValue)(conn)
        PrimeCacheUsingRepository(Of Manufacturer)(conn)
        PrimeCacheUsingRepository(Of PrintReport)(conn)

        ''  When we update cache with initial data from spec the validation must be done also
        Me.UpdateCacheWithValidate(conn)

        ' The token makes the simulation drop its sleeps, and Wait then blocks until it has sent
        ' its last report. Only then does the handler commit or clear, so the bar has reached its
        ' final value first.
        tokenSource.Cancel()
        simulatedProgress.Wait()

        If _hasCancelled Then Exit Sub

        ' Catches a cancel pressed after the last per-row check. Without a listener the flag keeps
        ' whatever value it has.
        If _objListener IsNot Nothing AndAlso _objListener.Worker.CancellationPending Then
            _hasCancelled = True
        End If
    End Sub

    ''' <summary>
    ''' Sends one message per entity, 'Getting clauses: i of n (notation)', adding
    ''' percentageToIncrease / n each time. For example, 80 points over 200 entities is 0.4 per
    ''' step; at 50 ms a step that takes about 10 s unless the token removes the sleeps. Each step
    ''' polls both the worker and the shared flag, and on either it sets the flag and returns, so
    ''' the main thread's later loads load nothing.
    ''' </summary>
    Private Sub SimulateProgressForPrimingEntities(ByVal allEntities As List(Of Entity),
                                                   ByVal token As CancellationToken,
                                                   ByVal currentPercentage As Decimal,
                                                   ByVal percentageToIncrease As Decimal)

        ' Without a listener there is nothing to report to and nothing to poll, so not even the
        ' closing report is sent.
        If _objListener Is Nothing Then Exit Sub

        Dim actionText As String = "Publishing"
        Dim totalCount As Integer = allEntities.Count
        Dim index As Integer = 0
        Dim millisToSleep As Integer = 50
        Dim increment As Decimal = 0


        ' The starting value is kept for the closing report, while currentPercentage, a ByVal
        ' copy, grows with each entity.
        Dim progress As Decimal = currentPercentage

        ' An empty list leaves the increment at 0. The loop then does nothing and only the closing
        ' report is sent.
        If allEntities.Any Then
            increment = percentageToIncrease / allEntities.Count
        End If

        For Each ent As Entity In allEntities

            ' Either source of cancel ends the simulation. Setting the shared flag here is what
            ' stops the repository loads still running on the other thread.
            If _objListener.Worker.CancellationPending OrElse _hasCancelled Then
                _hasCancelled = True
                Exit Sub
            End If

            ' Once the main thread has finished loading, the sleeps stop, so the rest of the
            ' entities are reported as fast as the worker accepts them.
            If token.IsCancellationRequested Then
                millisToSleep = 0
            End If

            currentPercentage = currentPercentage + increment
            index += 1

            Dim formattedNotation As String = FormatNotation(ent.GuidanceID, ent.Title, ent.DisplaySuffix)
            Dim s As String = String.Format("Getting clauses: {0} of {1} ({2})" _
                                            , index, totalCount, formattedNotation)

            ' CInt rounds .5 to the even number, so 10.5 shows as 10 and 11.5 as 12. With small
            ' increments the bar can hold still for a few steps.
            _objListener.Worker.ReportProgress(
                CInt(currentPercentage), New String() {_ProgressTitle, s})
            If millisToSleep > 0 Then

                Threading.Thread.Sleep(millisToSleep)

            End If
        Next

        ' Jumps to the start plus the full span, e.g. 10 + 80 = 90. This happens whether or not
        ' the loop ran, unless it exited on a cancel.
        _objListener.Worker.ReportProgress(
            CInt(progress + percentageToIncrease), New String() {_ProgressTitle, "Building job contents..."})
        Threading.Thread.Sleep(100)

    End Sub

    ''' <summary>
    ''' Reloads the navigator's data in place over cached copies, leaving the current user's
    ''' checked-out items as they are in memory. e.Argument is an array holding the listener, then
    ''' the collection of checked-out IDs.
    ''' </summary>
    Public Sub PrimeCacheForProjectNavigatorRefresh(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        _objListener = CType(e.Argument(0), ICacheProgress)
        ' Kept as Object and used late-bound. It must have a Contains method that accepts each
        ' Guid the predicates below pass to it.
        Dim checkedOutItemIDs As Object = e.Argument(1)

        Dim value As Decimal = Nothing

        Dim actionText As String = "Refreshing"

        ' The weights add up to 100: 3 + 3 + 4 + 80 + 10.
        Dim careAboutDict As New Dictionary(Of String, Integer) From {
            {"Refreshing job", 3},
            {"libraries", 3},
            {"Refreshing clauses", 4},
            {"clauses", 80},
            {"Refreshing job contents", 10}
        }

        _ProgressTitle = String.Format("Refresh Job {0} {1}", _objSpec.ProjectNumber, _objSpec.Title)

        ' With no action text the list is cleared and refilled with 'Refreshing job' three times,
        ' so the text given in it is never shown.
        ReportProgress(careAboutDict.First, New List(Of String) From {"Refreshing job…"}, value)

        ''Refresh excluded flags
        RefreshEntityExcludedFlags(Read(Of Entity)().ToList)
        ' Like the entity refresh just before it, this opens its own connection and brings the
        ' cached excluded flags in line with the store, before the reloads below filter on them.
        RefreshClassificationExcludedFlags(Read(Of ClassificationItem)().ToList)

        ' The handler does not reset the flag itself. By this point it holds the result of the
        ' last progress step above, or False if there is no listener.
        If _hasCancelled Then Exit Sub

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                ''Prime the slcp_Classification_Item_Ent_Link table
                '' Without this the deleted EntityID and ClassificationItemID are still in cache/
                ''                  this causes an exception when trying to view the guidance for the newly created section in another specification
                Me.ClearCache(Of ClassificationItemEntityLinkInfo)()
                ' The clear keeps only save-queued links, and only when any are queued. Reloading
                ' with replace on then brings back the rows still in the store, while deleted ones
                ' stay gone.
                PrimeCacheUsingRepository(Of ClassificationItemEntityLinkInfo)(conn, True)

                PrimeCacheUsingRepository(Of SourceDocument)(conn)

                Dim sourceDocNames As List(Of String) = Read(Of SourceDocument).Select(Function(f) f.Title).ToList

                ReportProgress(careAboutDict.Where(Function(f) f.Key = "libraries").FirstOrDefault, sourceDocNames, value, actionText)

                If _hasCancelled Then Exit Sub

                ReportProgress(careAboutDict.Where(Function(f) f.Key = "Refreshing clauses").FirstOrDefault, New List(Of String) From {"Refreshing clauses"}, value)

                If _hasCancelled Then Exit Sub

                ' Entities checked out by the current user are skipped, so their in-memory edits
                ' are not overwritten. Other non-excluded entities replace cached copies unless
                ' they are queued for save.
                PrimeCacheUsingRepository(Of Entity)(conn, True, Function(ent) ent.Excluded = False AndAlso Not checkedOutItemIDs.Contains(ent.EntityID))

                ' Only non-excluded entities are listed, formatted and sorted. For example, 160 of
                ' them share the 80 clause points at 0.5 each, with messages like 'Refreshing
                ' clauses: 3 of 160 (...)'.
                Dim entNotations As List(Of String) = (From ent In Read(Of Entity)()
                                                       Where ent.IsExcluded = False
                                                       Select notation = FormatNotation(ent.GuidanceID, ent.Title, ent.DisplaySuffix)
                                                       Order By notation).ToList

                ReportProgress(careAboutDict.Where(Function(f) f.Key = "clauses").FirstOrDefault, entNotations, value, actionText)

                If _hasCancelled Then Exit Sub

                PrimeCacheUsingRepository(Of JobDetails)(conn, True)

                ' Schedules follow the same rule as entities: excluded ones and those checked out
                ' by this user are left as cached.
                PrimeCacheUsingRepository(Of Schedule)(conn, True, Function(s) s.Excluded = False AndAlso Not checkedOutItemIDs.Contains(s.ScheduleID))

                ' An item is skipped only when both it and its parent are in the checked-out set,
                ' because Not A OrElse Not B equals Not (A AndAlso B). An item that is checked out
                ' without its parent is still reloaded.
                PrimeCacheUsingRepository(Of ClassificationItem)(conn, True,
                                                                 Function(ci) ci.IsExcluded = False AndAlso
                                                                     (Not checkedOutItemIDs.Contains(ci.ClassificationItemID) OrElse
                                                                      Not checkedOutItemIDs.Contains(ci.ParentClassificationItemID)))

                ' Documents checked out by this user keep their cached copy; their link rows below
                ' are still reloaded.
                PrimeCacheUsingRepository(Of DrawingAndDocument)(conn, True,
                                                                    Function(f) Not checkedOutItemIDs.Contains(f.DocumentID))

                PrimeCacheUsingRepository(Of DrawingAndDocumentLinkInfo)(conn, True)

                PrimeCacheUsingRepository(Of EntityReportLinkInfo)(conn, True)

                PrimeCacheUsingRepository(Of Report)(conn, True)

                PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn, True)
                PrimeCacheUsingRepository(Of SourceDocumentCILinkInfo)(conn, True)
                PrimeCacheUsingRepository(Of SourceDocumentEntityLinkInfo)(conn, True)
                PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn, True,
                                                                            Function(f) f.IsExcluded = False AndAlso Not checkedOutItemIDs.Contains(f.EntityID))
                PrimeCacheUsingRepository(Of ScheduleLinkInfo)(conn, True, Function(f) f.IsExcluded = False)
                PrimeCacheUsingRepository(Of Space)(conn, True, Function(s) Not checkedOutItemIDs.Contains(s.SpaceID))
                PrimeCacheUsingRepository(Of SpaceEntityLinkInfo)(conn, True)

                PrimeCacheUsingRepository(Of ValidateAction)(conn, True)
                PrimeCacheUsingRepository(Of ValidateGuidance)(conn, True)
                PrimeCacheUsingRepository(Of ValidatePolling)(conn, True)

                ' Universal keywords are loaded through the shared helper on the same open
                ' connection.
                PrimeCacheForUniversalKeyword(conn)

                ' JobDetails has just been reloaded, and its title is pushed to the spec so the
                ' displayed title follows the store.
                _objSpec.ChangeSpecTitle(_objSpec.JobDetails.Title)

                ReportProgress(careAboutDict.Where(Function(f) f.Key = "Refreshing job contents").FirstOrDefault, New List(Of String) From {"Refreshing job contents"}, value)

                If _hasCancelled Then
                    conn.Close()
                    Exit Sub
                End If

                conn.Close()
            End Using
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("PrimeCacheForProjectNavigatorRefresh | {0}", ex.Message))
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Loads links, keywords, entities and classification items with no listener. Keywords replace
    ''' cached copies, while the other types keep any entry already cached. Any exception is caught
    ''' and dropped, so whatever loaded before it stays in the cache.
    ''' </summary>
    Public Sub PrimeCacheForMilestones()
        _hasCancelled = False
        _objListener = Nothing
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn)
                PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn)
                ' Replace is on for keywords only, so the newest store rows overwrite keyword
                ' entries that are not queued for save.
                PrimeCacheUsingRepository(Of Keyword)(conn, True)
                PrimeCacheUsingRepository(Of Entity)(conn)
                PrimeCacheUsingRepository(Of ClassificationItem)(conn)

                conn.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Loads one system without checking out its members. The listener is cleared, so nothing is
    ''' reported. The first progress step inside also sets _hasCancelled False, because
    ''' ReportProgressToUI returns False when there is no listener.
    ''' </summary>
    Public Sub PrimeCacheForMilestones(ByVal system As SystemEntity)
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                _objListener = Nothing
                ' The system is passed ByRef, so the caller's variable may end up holding the
                ' instance freshly read from the store.
                LoadSystemIntoCache(conn, system, False)

                conn.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads one work section without checkout and with no listener. Exceptions are caught and
    ''' dropped.
    ''' </summary>
    Public Sub PrimeCacheForMilestones(ByVal prelim As ClassificationItem)
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                _objListener = Nothing
                _hasCancelled = False
                LoadWorkSectionIntoCache(conn, prelim, False)

                conn.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fetches only the given label's links and replaces cached copies. ParentSpec is set here
    ''' because these rows bypass PrimeCacheUsingRepository.
    ''' </summary>
    Public Sub PrimeCacheForLabel(ByVal label As Label)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                Using repo As New LabelLinkInfoRepository(_objSpec, conn)
                    Dim labelLinks As List(Of LabelLinkInfo) = repo.GetForLabel(label.LabelID)
                    For Each labelLink As LabelLinkInfo In labelLinks
                        labelLink.ParentSpec = _objSpec
                        Me.AddToCache(Of LabelLinkInfo)(labelLink.EntityKey, labelLink, True)
                    Next
                End Using

                conn.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' All four parts must be non-empty. If any is empty or Nothing, nothing is loaded and no
    ''' connection is opened.
    ''' </summary>
    Public Sub PrimeCacheForClassificationItem(group As String, subgroup As String, worksection As String, clause As String)
        If Not String.IsNullOrEmpty(group) AndAlso Not String.IsNullOrEmpty(subgroup) _
            AndAlso Not String.IsNullOrEmpty(worksection) AndAlso Not String.IsNullOrEmpty(clause) Then

            ' The IDs run from most to least specific. Group G, subgroup S, worksection W and
            ' clause C give G_S_W_C, G_S_W, G_S and G, so the clause's item and each of its
            ' ancestors come back from one query.
            Dim guidanceIds As New List(Of String) From {
                String.Format("{0}_{1}_{2}_{3}", group, subgroup, worksection, clause),
                String.Format("{0}_{1}_{2}", group, subgroup, worksection),
                String.Format("{0}_{1}", group, subgroup),
                String.Format("{0}", group)
            }

            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()

                Using cir As New ClassificationItemRepository(_objSpec, conn)

                    Dim classificationItems As List(Of ClassificationItem) = cir.GetByGuidanceIds(guidanceIds)

                    For Each classificationItem As ClassificationItem In classificationItems
                        ' Replace is off, so an item already cached keeps its instance. Excluded
                        ' items and Nothing entries are not added.
                        If classificationItem IsNot Nothing AndAlso classificationItem.IsExcluded = False Then
                            Me.AddToCache(Of ClassificationItem)(classificationItem.EntityKey, classificationItem, False)
                        End If
                    Next

                End Using

                conn.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Needs a connection that is already open. Universal keywords replace cached copies unless
    ''' they are queued for save.
    ''' </summary>
    Public Sub PrimeCacheForUniversalKeyword(conn As IDbConnection)
        ''  load universal keywords
        Using keywordRepo As New KeywordRepository(_objSpec, conn)
            Dim universalKeywords As List(Of Keyword) = keywordRepo.GetUniversalKeywords()
            For Each universalKeyword As Keyword In universalKeywords
                AddToCache(Of Keyword)(universalKeyword.EntityKey, universalKeyword, True)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Loads keywords for keywords display pane in project navigator
    ''' </summary>
    ''' <param name="documentID">Document ID</param>
    ''' <remarks></remarks>
    Public Sub PrimeCacheForKeywordsByDocumentID(ByVal documentId As Guid)

        ' This document's links are reloaded first, so the keyword IDs below come from the store
        ' rather than from a stale cache.
        Me.PrimeDrawingAndDocumentLinks(documentId)

        ' Each link row yields its keyword's ID; the rows of other documents are filtered out.
        Dim keywordIDList As List(Of Guid) =
            (From docLinks As DrawingAndDocumentLinkInfo In Me.Read(Of DrawingAndDocumentLinkInfo)()
             Where docLinks.DocumentID = documentId
             Select docLinks.KeywordID).ToList()

        ' With no links there are no keywords to fetch, and the method returns before opening a
        ' connection.
        If keywordIDList Is Nothing OrElse keywordIDList.Any() = False Then Exit Sub

        Dim keywordList As New List(Of Keyword)

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

            conn.Open()

            Using keywordRepo As New KeywordRepository(_objSpec, conn)
                keywordList = keywordRepo.GetKeywordsForKeywordIdList(keywordIDList)
                For Each keyword In keywordList
                    ' Keywords queued for save are left out completely, so pending in-memory edits
                    ' stay ahead of the store copy.
                    If Not keyword.IsInSaveQueue Then
                        Me.AddToCache(Of Keyword)(keyword.EntityKey, keyword, True)
                    End If
                Next
            End Using

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Loads keywords for keywords display pane in project navigator
    ''' </summary>
    ''' <param name="spaceID">Space ID</param>
    ''' <remarks></remarks>
    Public Sub PrimeCacheForKeywordsBySpaceID(ByVal spaceID As Guid)
        ' Reloads every space link, not just this space's, before filtering them by space.
        Me.PrimeSpaceLinks()

        ' Links flagged excluded are dropped, so only the space's current members lead to
        ' keywords.
        Dim entityIDs As List(Of Guid) = (From spaceLinks In Me.Read(Of SpaceEntityLinkInfo)
                                         Where spaceLinks.SpaceID = spaceID AndAlso spaceLinks.IsExcluded = False
                                         Select spaceLinks.EntityID).ToList()

        If entityIDs Is Nothing OrElse entityIDs.Any() = False Then Exit Sub

        Dim keywordList As New List(Of Keyword)

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

            conn.Open()

            Using keywordRepo As New KeywordRepository(_objSpec, conn)
                ' Location keywords whose parent is one of the space's non-excluded entities.
                keywordList = keywordRepo.GetByLocationKeywordsByParentEntityIDs(entityIDs)
                For Each keyword In keywordList
                    If Not keyword.IsInSaveQueue Then
                        Me.AddToCache(Of Keyword)(keyword.EntityKey, keyword, True)
                    End If
                Next
            End Using

            conn.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Adds the given items without replacing cached ones. A failure is logged and skips the rest
    ''' of the list.
    ''' </summary>
    Public Sub PrimeCacheForClassificationItems(ByVal objClassificationItems As List(Of ClassificationItem))

        Try
            For Each objItem As ClassificationItem In objClassificationItems
                Me.AddToCache(Of ClassificationItem)(objItem.EntityKey, objItem, False)
            Next

        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces cached copies but skips items queued for save. Failures are passed to the caller.
    ''' </summary>
    Public Sub PrimeCacheForClassificationItemsNotInSaveQueue(classificationItems As List(Of ClassificationItem))
        Try
            For Each objItem As ClassificationItem In classificationItems
                If Not objItem.IsInSaveQueue Then
                    Me.AddToCache(Of ClassificationItem)(objItem.EntityKey, objItem, True)
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reloads both link types over cached copies on a connection of its own.
    ''' </summary>
    Public Sub PrimeEntityParentSystemAndEntityParentKeywordLinks()
        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

            conn.Open()

            PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn, True)
            PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn, True)

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Loads all entities for browsing purposes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrimeEntitiesForBrowsing()
        ''  Get checked out items - make sure excluded flag is refreshed first leave these in the cache
        Dim objCheckoutItems As List(Of ICheckoutItem) = _objSpec.MultiplayerManager.GetAllCheckoutItemsForCurrentUser().ToList()
        ' IDs of the items the current user has checked out. Their cached copies are left alone by
        ' the reloads below.
        Dim checkedOutItemGuids As List(Of Guid) = (From c In objCheckoutItems Select c.ID).ToList()

        ' Excluded flags are refreshed first, so the Excluded filters below see the store's
        ' current values.
        RefreshEntityExcludedFlags(Read(Of Entity)().ToList)
        RefreshClassificationExcludedFlags(Read(Of ClassificationItem)().ToList)

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()
            PrimeCacheUsingRepository(Of Entity)(conn, True,
                                                 Function(f) f.Excluded = False AndAlso Not checkedOutItemGuids.Contains(f.EntityID))

            ' Same rule as the navigator refresh: an item is skipped only when it and its parent
            ' are both checked out.
            PrimeCacheUsingRepository(Of ClassificationItem)(conn, True,
                                                             Function(f) f.IsExcluded = False AndAlso
                                                                    Not (checkedOutItemGuids.Contains(f.ClassificationItemID) AndAlso checkedOutItemGuids. _
                                                                    Contains(CType(f.ParentClassificationItemID, Guid))))

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reloads the labels into the cache
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrimeCacheForLabels()
        ' Resets the cancel state and clears the cached labels, keeping save-queued ones if any
        ' label is queued. It then reloads them all.
        _hasCancelled = False
        _objListener = Nothing
        Me.ClearCache(Of Label)()
        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()
            PrimeCacheUsingRepository(Of Label)(conn)
            conn.Close()
        End Using
    End Sub


    ''' <summary>
    ''' Takes an already open SQLite connection from the caller and leaves it open. The entity and
    ''' its identifier keyword go into the add queue marked provisional, so Commit drops them and
    ''' Discard passes their keys to the save list. The keyword links go straight into the cache.
    ''' Returns Nothing when no entity has the ID.
    ''' </summary>
    Public Function PrimeEntityForTypeCleanUp(conn As SQLite.SQLiteConnection, entityID As Guid) As Entity

        Dim objEntity As Entity

        Using repo As New EntityRepository(_objSpec, conn)
            objEntity = repo.Get(entityID)
        End Using

        If objEntity IsNot Nothing Then
            objEntity.MarkAsProvisional()
            ' Replace is off, so an entity already queued under this key stays and this instance
            ' is not queued.
            Me.Add(Of Entity)(objEntity.EntityKey, objEntity, False)
        End If

        Dim objKeyword As Keyword
        Using repo As New KeywordRepository(_objSpec, conn)
            objKeyword = repo.GetIdentifierKeywordByParentEntityId(entityID)
        End Using

        If objKeyword IsNot Nothing Then
            objKeyword.MarkAsProvisional()
            ' The identifier keyword follows the same provisional path as its entity.
            Me.Add(Of Keyword)(objKeyword.EntityKey, objKeyword, False)
        End If

        Dim keywordLinks As List(Of KeywordLinkInfo)
        Using repo As New KeywordLinkInfoRepository(_objSpec, conn)
            keywordLinks = repo.GetByChildEntityID(entityID).ToList()
        End Using

        If keywordLinks.Count > 0 Then
            For Each keywordLink In keywordLinks
                ' The links where this entity is the child go to the committed cache without
                ' replacing, so they stay after a Commit.
                Me.AddToCache(Of KeywordLinkInfo)(keywordLink.EntityKey, keywordLink, False)
            Next
        End If

        Return objEntity

    End Function
    ''' <summary>
    ''' Primes the system and keyword links for the entity passed in the worker argument
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrimeSystemAndKeywordLinksForEditor(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Worker handler. e.Argument holds the listener, then the entity.
        _hasCancelled = False
        _objListener = CType(e.Argument(0), ICacheProgress)
        Dim ent As Entity = CType(e.Argument(1), Entity)
        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Priming System and KeywordLinks for editor " & ent.ClauseTitleFull & " from " & _objSpec.URL)

        ' With a listener the title reads 'Removing <notation>' and the bar advances 25 steps of
        ' 1%.
        If Not _objListener Is Nothing Then
            _ProgressTitle = String.Format("Removing {0}", FormatNotation(ent.GuidanceID, ent.Title, ent.DisplaySuffix))
            Me.ReportProgress(New KeyValuePair(Of String, Integer)("Initialising", 25), New List(Of String) From {"Initialising"}, Decimal.Zero)
            If _hasCancelled Then Exit Sub
        End If


        ' The entity's own ID is used as a system ID. This loads links where it is the system,
        ' every system link of those member clauses, and the clauses' keyword links.
        Me.PrimeSystemAndKeywordLinksForEditor(ent.EntityID)

        ' e.Cancel is not set on this path. A cancel seen during the report returns before
        ' e.Result is assigned.
        e.Result = ent
    End Sub

    ''' <summary>
    ''' Loads the system entity by id and then prime the keywords
    ''' </summary>
    ''' <param name="systemID">Guid</param>
    ''' <remarks></remarks>
    Public Sub PrimeSystemAndKeywordLinksForEditor(ByVal systemID As Guid)
        ' A single ID is wrapped as a one-element array for the array overload.
        Me.PrimeSystemAndKeywordLinksForEditor(New Guid() {systemID})
    End Sub

    ''' <summary>
    ''' Brings the cached system links of the given systems in line with the store. For example,
    ''' take system S with clauses A and B, where A is also in T. The store gives (S,A), (S,B) and
    ''' (T,A), which are cached. A persisted cached link (S,C) that Except does not match is
    ''' removed. The clauses' keyword links are then loaded.
    ''' </summary>
    Public Sub PrimeSystemAndKeywordLinksForEditor(ByVal systemIDs As Guid())

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()
            Dim entitySystemIDs As List(Of Guid)

            Using repo As New EntityParentSystemLinkInfoRepository(_objSpec, conn)
                ' First query: every link whose system is one of the given IDs.
                Dim entitySystems As EntityParentSystemLinkInfo() = repo.GetBySystemId(systemIDs)

                entitySystemIDs = (From sys As EntityParentSystemLinkInfo In entitySystems
                                     Select sys.EntityID).ToList()

                ' Second query: every system link of those member clauses, so their memberships in
                ' other systems are included too.
                Dim clauseEntitySystems As EntityParentSystemLinkInfo() = repo.GetByEntityIds(entitySystemIDs.ToArray())

                ' Union drops repeats, so a link returned by both queries is kept once, as judged
                ' by the type's equality.
                Dim DistinctSystemInfos As EntityParentSystemLinkInfo() = entitySystems.Union(clauseEntitySystems).ToArray()

                ' Only persisted links are candidates for removal, so new in-memory links that
                ' have never been saved stay.
                Dim currentCache As List(Of EntityParentSystemLinkInfo) =
                    (From epl As EntityParentSystemLinkInfo In Me.Read(Of EntityParentSystemLinkInfo).ToList
                                 Where epl.IsPersisted AndAlso
                                 (entitySystemIDs.Contains(epl.EntityID) OrElse Array.Exists(systemIDs,
                                 Function(e) e = epl.SystemID))).ToList()

                ' Cached links that Except does not match to a link just read are removed, from
                ' the cache or else from the add queue.
                Dim excludedLinks As IEnumerable(Of EntityParentSystemLinkInfo) = currentCache.Except(DistinctSystemInfos)
                Me.RemoveMany(excludedLinks)

                For Each entSys As EntityParentSystemLinkInfo In DistinctSystemInfos
                    ' Replace is on, so fresh rows overwrite cached ones unless they are queued
                    ' for save.
                    Me.AddToCache(Of EntityParentSystemLinkInfo)(entSys.EntityKey, entSys, True)
                Next
            End Using

            Using repo As New KeywordLinkInfoRepository(_objSpec, conn)
                ' Keyword links are fetched for the member clauses only, not for the systems
                ' themselves.
                Dim keywordLinks As List(Of KeywordLinkInfo) =
                    repo.GetByEntityIds(entitySystemIDs).ToList()

                For Each keywordLink As KeywordLinkInfo In keywordLinks
                    Me.AddToCache(Of KeywordLinkInfo)(keywordLink.EntityKey, keywordLink, True)
                Next

            End Using
            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Should be called on opening of an Entity to be edited.  Load all the ScheduleLinks to entity and the first(only) schedule
    ''' </summary>
    ''' <param name="entityID">ID of Entity being opened</param>
    ''' <remarks></remarks>
    Public Sub PrimeScheduleLinksForEntity(ByVal entityID As Guid)
        Dim objScheduleLinks As New List(Of ScheduleLinkInfo)
        Dim objSchedule As Schedule = Nothing

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()

            Using repoSL As New ScheduleLinkInfoRepository(_objSpec, conn)
                ' Every schedule link of this entity.
                objScheduleLinks = repoSL.GetByEntityID(entityID).ToList
            End Using

            For Each objScheduleLink As ScheduleLinkInfo In objScheduleLinks
                ' Links go in without replacing cached ones, so an instance already in the cache
                ' wins.
                Me.AddToCache(Of ScheduleLinkInfo)(objScheduleLink.EntityKey, objScheduleLink, False)
            Next

            If objScheduleLinks.Any Then

                ' Only the schedule named by the first link is fetched; it too keeps any cached
                ' copy.
                Dim objScheduleID As Guid = objScheduleLinks.Select(Function(sl) sl.ScheduleID).FirstOrDefault
                Using repoS As New ScheduleRepository(_objSpec, conn)
                    objSchedule = repoS.Get(objScheduleID)
                End Using

                Me.AddToCache(Of Schedule)(objSchedule.EntityKey, objSchedule, False)
            End If

            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The selection modes are integers passed straight to the keyword query. All keywords not
    ''' queued for save replace cached copies first. The special-value subset then goes to
    ''' PrimeKeywordsAndParentEntitiesForReport with replace on.
    ''' </summary>
    Public Sub PrimeCacheForSpecialValuesAndContractorsChoiceReport(ByVal selectionModes As List(Of Integer))
        ''  Get keywords in the special value selection mode
        Dim specialValueKeywords As New List(Of Keyword)
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                Me.PrimeCacheUsingRepository(Of Keyword)(conn, True, Function(x) x.IsInSaveQueue = False)

                Using keywordRepo As New KeywordRepository(_objSpec, conn)
                    ' Keywords whose selection mode is in the given list.
                    specialValueKeywords = keywordRepo.GetSpecialValueKeywordsInList(selectionModes)
                End Using

                If specialValueKeywords.Any() Then
                    PrimeKeywordsAndParentEntitiesForReport(specialValueKeywords, conn, True)
                End If

                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Creates an in-memory cache of QUAVOVEXSpecObjects needed for the External Documents Report
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrimeCacheForExternalDocumentsReport()

        ' Reloads every external document, then the keywords named by their reference IDs, and the
        ' parent entities of those keywords.
        Dim keywords As New List(Of Keyword)
        Dim externalDocs As New List(Of ExternalDocument)
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                ''  This clear cache is required in case the report is run from a spec home environment - it will have already cached them on load.
                Me.ClearCache(Of ExternalDocument)()

                ' The external-document cache has just been cleared, so every store row not queued
                ' for save is added fresh.
                Using objRepository As New ExternalDocumentRepository(_objSpec, conn)
                    ''  Get all external documents
                    externalDocs = objRepository.GetAllExternalDocuments()
                End Using

                For Each externalDoc In externalDocs
                    If Not externalDoc.IsInSaveQueue Then
                        Me.AddToCache(Of ExternalDocument)(externalDoc.EntityKey, externalDoc, True)
                    End If
                Next

                '' Get All Keywords that are in the external document notations
                Dim notationList As New List(Of String)

                For Each externalDoc In externalDocs
                    ' Only reference IDs that contain an underscore are taken as notations:
                    ' 'AB_12' is kept, while 'AB12' is not.
                    If externalDoc.ReferenceID.Contains("_") Then
                        notationList.Add(externalDoc.ReferenceID)
                    End If
                Next

                ''  prime the cache with keywords
                PrimeCacheUsingRepository(Of Keyword)(conn, True, Function(x) x.IsInSaveQueue = False)
                Using keywordRepo As New KeywordRepository(_objSpec, conn)
                    If notationList.Any Then
                        ' With no notations no query runs. keywords then stays the empty list, and
                        ' the parent step below is skipped.
                        keywords = keywordRepo.GetKeywordsForNotationList(notationList)
                    End If
                End Using

                ''  Get Parent entites for keywords
                If keywords.Any Then
                    PrimeKeywordsAndParentEntitiesForReport(keywords, conn, True)
                End If

                conn.Close()

            End Using
        Catch ex As Exception
            Throw ex

        End Try

    End Sub


    ''' <summary>
    ''' Clears the cached drawings and documents, keeping save-queued ones if any are queued, then
    ''' adds every store row that is not queued for save.
    ''' </summary>
    Public Sub PrimeCacheForDrawingsAndDocuments()
        Dim drawingsAndDocs As New List(Of DrawingAndDocument)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                ''  This clear cache is required in case the report is run from a spec home environment - it will have already cached them on load.
                Me.ClearCache(Of DrawingAndDocument)()

                Using objRepository As New DrawingAndDocumentRepository(_objSpec, conn)
                    ''  Get all drawings and documents
                    drawingsAndDocs = objRepository.GetAll
                End Using

                For Each drawingAndDoc In drawingsAndDocs
                    If Not drawingAndDoc.IsInSaveQueue Then
                        Me.AddToCache(Of DrawingAndDocument)(drawingAndDoc.EntityKey, drawingAndDoc, True)
                    End If
                Next

                conn.Close()

            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub PrimeCacheForDocumentsReport()
        ' Reloads documents and their links, then the keywords those links point to, and the
        ' keywords' parent entities.
        Dim drawingAndDocumentIDs As New List(Of Guid)
        Dim keywordList As New List(Of Keyword)
        Dim drawingAndDocuments As New List(Of DrawingAndDocument)
        Dim drawingAndDocumentLinkInfos As New List(Of DrawingAndDocumentLinkInfo)

        Try

            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                ''  This clear cache is required in case the report is run from a spec home environment - it will have already cached them on load.
                Me.ClearCache(Of DrawingAndDocument)()
                Using repo As New DrawingAndDocumentRepository(_objSpec, conn)
                    drawingAndDocuments = repo.GetAll()
                End Using

                For Each drawingAndDoc In drawingAndDocuments
                    If Not drawingAndDoc.IsInSaveQueue Then
                        Me.AddToCache(Of DrawingAndDocument)(drawingAndDoc.EntityKey, drawingAndDoc, True)
                    End If
                Next

                ''  This clear cache is required in case the report is run from a spec home environment - it will have already cached them on load.
                Me.ClearCache(Of DrawingAndDocumentLinkInfo)()
                ' Every link row is read. Those queued for save are not cached, but their keyword
                ' IDs are still collected.
                Using repo As New DrawingAndDocumentLinkInfoRepository(_objSpec, conn)
                    drawingAndDocumentLinkInfos = repo.GetAll()
                End Using

                For Each drawingAndDocLink In drawingAndDocumentLinkInfos
                    If Not drawingAndDocLink.IsInSaveQueue Then
                        Me.AddToCache(Of DrawingAndDocumentLinkInfo)(drawingAndDocLink.EntityKey, drawingAndDocLink, True)
                    End If
                    ' drawingAndDocumentIDs receives each link's KeywordID, including the links
                    ' left out of the cache, and it drives the keyword query below.
                    drawingAndDocumentIDs.Add(drawingAndDocLink.KeywordID)
                Next

                ''  prime the cache with keywords
                PrimeCacheUsingRepository(Of Keyword)(conn, True, Function(x) x.IsInSaveQueue = False)
                ' With no links no keyword query runs, and the parent step is skipped as well.
                If drawingAndDocumentIDs.Any Then
                    Using keywordRepo As New KeywordRepository(_objSpec, conn)
                        keywordList = keywordRepo.GetKeywordsForKeywordIdList(drawingAndDocumentIDs)
                    End Using
                End If

                ''  Get Parent entites for keywords
                If keywordList.Any Then
                    PrimeKeywordsAndParentEntitiesForReport(keywordList, conn, True)
                End If

                conn.Close()
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads all user guidance, then each one's parent entity and, where set, its keyword. Rows
    ''' queued for save are skipped when caching but still contribute their IDs.
    ''' </summary>
    Public Sub PrimeCacheForUserGuidance()
        Dim userGuidanceList As New List(Of UserGuidance)
        Dim entityIDList As New List(Of Guid)
        Dim keywordList As New List(Of Keyword)
        Dim keywordIDList As New List(Of Guid)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()

                ''  Get the userguidance entites
                Using repo As New UserGuidanceRepository(_objSpec, conn)
                    userGuidanceList = repo.GetAllUserGuidance()
                End Using

                For Each userGuidance In userGuidanceList
                    If Not userGuidance.IsInSaveQueue Then
                        Me.AddToCache(Of UserGuidance)(userGuidance.EntityKey, userGuidance, True)
                    End If
                    ''  Get the EntityID and KeywordID
                    entityIDList.Add(userGuidance.EntityID)
                    ' Guidance without a keyword contributes only its entity ID.
                    If userGuidance.KeywordID.HasValue Then
                        keywordIDList.Add(userGuidance.KeywordID)
                    End If
                Next

                ''  Get the parent entities
                Using repo As New EntityRepository(_objSpec, conn)
                    Dim entity As Entity
                    ' Entities are fetched with one query per ID. An ID repeated across guidance
                    ' rows is fetched again and replaces the earlier copy.
                    For Each entID As Guid In entityIDList
                        entity = repo.Get(entID)
                        If Not entity.IsInSaveQueue Then
                            Me.AddToCache(Of Entity)(entity.EntityKey, entity, True)
                        End If
                    Next
                End Using

                ''  Get the keywords
                If keywordIDList.Any Then
                    ''prime the cache with keywords
                    Using repo As New KeywordRepository(_objSpec, conn)
                        keywordList = repo.GetKeywordsForKeywordIdList(keywordIDList)
                    End Using

                    For Each keyword In keywordList
                        If Not keyword.IsInSaveQueue Then
                            Me.AddToCache(Of Keyword)(keyword.EntityKey, keyword, True)
                        End If
                    Next
                End If

                conn.Close()
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' replaceExistingObject applies to manufacturers, their links and the parent step for the
    ''' report. The keyword prime always replaces.
    ''' </summary>
    Public Sub PrimeCacheForManufacturers(Optional replaceExistingObject As Boolean = True)
        Dim keywordIds As New List(Of Guid)
        Dim keyWordList As New List(Of Keyword)
        Dim manufacturers As New List(Of Manufacturer)
        Dim manufacturerLinks As New List(Of ManufacturerLinkInfo)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()

                ''  This clear cache is required in case the report is run from a spec home environment - it will have already cached them on load.
                Me.ClearCache(Of Manufacturer)()

                Using repo As New ManufacturerRepository(_objSpec, conn)
                    manufacturers = repo.GetAll()
                End Using

                For Each manufacturer In manufacturers
                    If Not manufacturer.IsInSaveQueue Then
                        Me.AddToCache(Of Manufacturer)(manufacturer.EntityKey, manufacturer, replaceExistingObject)
                    End If
                Next

                ''  This clear cache is required in case the report is run from a spec home environment - it will have already cached them on load.
                Me.ClearCache(Of ManufacturerLinkInfo)()

                Using repo As New ManufacturerLinkInfoRepository(_objSpec, conn)
                    manufacturerLinks = repo.GetAll()
                End Using

                For Each manufacturerLink In manufacturerLinks
                    If Not manufacturerLink.IsInSaveQueue Then
                        Me.AddToCache(Of ManufacturerLinkInfo)(manufacturerLink.EntityKey, manufacturerLink, replaceExistingObject)
                    End If
                    ' Keyword IDs come from every link, including the ones not cached because they
                    ' are queued for save.
                    keywordIds.Add(manufacturerLink.KeywordID)
                Next

                ''  prime the cache with keywords
                PrimeCacheUsingRepository(Of Keyword)(conn, True, Function(x) Not _objSpec.SaveListManager.IsInSaveList(x))
                ' The keyword prime just before this filters with the save list manager's
                ' IsInSaveList rather than IsInSaveQueue.
                If keywordIds.Any Then
                    Using keywordRepo As New KeywordRepository(_objSpec, conn)
                        keyWordList = keywordRepo.GetKeywordsForKeywordIdList(keywordIds)
                    End Using
                End If

                ''  Get Parent entites for keywords
                If keyWordList.Any Then
                    PrimeKeywordsAndParentEntitiesForReport(keyWordList, conn, replaceExistingObject)
                End If

                conn.Close()
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Resets the cancel state and listener, clears the type (keeping save-queued entries if any
    ''' are queued) and reloads it.
    ''' </summary>
    Public Sub PrimeSpaceLinks()
        _hasCancelled = False
        _objListener = Nothing
        Me.ClearCache(Of SpaceEntityLinkInfo)()
        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()
            PrimeCacheUsingRepository(Of SpaceEntityLinkInfo)(conn)
            conn.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Same pattern as PrimeSpaceLinks, for the spaces themselves.
    ''' </summary>
    Public Sub PrimeSpaces()
        _hasCancelled = False
        _objListener = Nothing
        Me.ClearCache(Of Space)()

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()
            PrimeCacheUsingRepository(Of Space)(conn)
            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern for every document link.
    ''' </summary>
    Public Sub PrimeDrawingAndDocumentLinks()
        _hasCancelled = False
        _objListener = Nothing
        Me.ClearCache(Of DrawingAndDocumentLinkInfo)()

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()
            PrimeCacheUsingRepository(Of DrawingAndDocumentLinkInfo)(conn)
            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Meant to refresh one document's links and keep the others. When no link of this type is
    ''' queued for save, ClearCache drops the whole type without applying the predicate, and only
    ''' this document's links come back.
    ''' </summary>
    Public Sub PrimeDrawingAndDocumentLinks(ByVal docID As Guid)
        _hasCancelled = False
        _objListener = Nothing
        Me.ClearCache(Of DrawingAndDocumentLinkInfo)(Function(docLinks) docLinks.DocumentID = docID)

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            conn.Open()
            ' Replace is off, but the matching entries were just cleared, so these rows are added
            ' fresh.
            PrimeCacheUsingRepository(Of DrawingAndDocumentLinkInfo)(conn, False, Function(docLinks) docLinks.DocumentID = docID)
            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Loads keywords with empty values and parent entities for the empty values report
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrimeCacheForEmptyValues()

        ' Loads all keywords not queued for save, then the ones with empty values, and hands those
        ' to the parent-entity step.
        Dim emptyValueKeywords As New List(Of Keyword)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                ''  prime the cache with keywords
                PrimeCacheUsingRepository(Of Keyword)(conn, True, Function(x) x.IsInSaveQueue = False)

                Using keywordRepo As New KeywordRepository(_objSpec, conn)
                    emptyValueKeywords = keywordRepo.GetKeywordsForEmptyValues()
                End Using

                ''  Get Parent entites for keywords
                If emptyValueKeywords.Any Then
                    PrimeKeywordsAndParentEntitiesForReport(emptyValueKeywords, conn, True)
                End If

                conn.Close()
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads keywords with missing links and parent entities for the missing links report
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrimeCacheForMissingLinks()

        ' Loads all entities, reloads keyword links and then the keywords that
        ' GetAllKeywordsWithRlEnts returns, together with their parent entities.
        Dim linkedKeywords As New List(Of Keyword)
        _hasCancelled = False
        _objListener = Nothing

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                ' All entities are loaded, excluded ones included, without replacing cached
                ' copies.
                PrimeCacheUsingRepository(Of Entity)(conn)


                ''  This clear cache is required in case the report is run from a spec home environment - it will have already cached them on load.
                Me.ClearCache(Of KeywordLinkInfo)()
                ' Replace on after the clear, so only save-queued links keep their in-memory
                ' instance.
                PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn, True)

                Using keywordRepo As New KeywordRepository(_objSpec, conn)
                    ''  Get all keywords that are missing links (Linked but flags not message)
                    linkedKeywords = keywordRepo.GetAllKeywordsWithRlEnts()
                End Using

                ''  Get Parent entites for keywords
                If linkedKeywords.Any Then
                    PrimeKeywordsAndParentEntitiesForReport(linkedKeywords, conn, True)
                End If

                conn.Close()
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Updates the cache with in-validated validate data
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <remarks></remarks>
    Public Sub UpdateCacheWithValidate(conn As IDbConnection)
        ' Replace is on, so validate rows overwrite cached ones with the same key unless those
        ' rows are queued for save.
        PrimeCacheUsingRepository(Of ValidateAction)(conn, True)
        PrimeCacheUsingRepository(Of ValidateGuidance)(conn, True)
        PrimeCacheUsingRepository(Of ValidatePolling)(conn, True)
    End Sub

    ''' <summary>
    ''' Given a repository type runs the general GetAll method and adds the resultes to the cache
    ''' </summary>
    ''' <typeparam name="T">Repository object [T]</typeparam>
    ''' <param name="conn">IDBConnection</param>
    ''' <remarks></remarks>
    Private Sub PrimeCacheUsingRepository(Of T As {Class})(ByVal conn As IDbConnection,
                                                          Optional ByVal replaceExistingObject As Boolean = False,
                                                          Optional ByVal predicate As Func(Of T, Boolean) = Nothing)

        ' Once a cancellation has been recorded, every later call of that load loads nothing. That
        ' is why the long runs of calls in the priming methods need no check between them.
        If _hasCancelled Then

            ''  If we know the parent thread is stopped don't keep running the process
        Else
            ' GetAll applies the predicate if one is given. Each row is marked persisted and tied
            ' to this spec before it is cached under GetType(T), not under its runtime type.
            Using objRepo As New BaseRepository(Of T)(_objSpec, conn)
                For Each objResult As T In objRepo.GetAll(predicate)
                    ' T must derive from QUAVOVEXSpecObject, because the result of the cast is
                    ' used without a null check.
                    Dim nso As QUAVOVEXSpecObject = TryCast(objResult, QUAVOVEXSpecObject)
                    nso.IsPersisted = True
                    nso.ParentSpec = _objSpec

                    ' With replace off, an existing cached entry wins. With replace on it is
                    ' overwritten unless the new row reports itself queued for save, except for a
                    ' SystemEntity.
                    Me.AddToCache(Of T)(nso.EntityKey, nso, replaceExistingObject)

                    ' The check comes after the add, so the row that sees the cancel is already in
                    ' the cache.
                    If _objListener IsNot Nothing Then
                        If _objListener.Worker.CancellationPending Then
                            _hasCancelled = True
                            Exit Sub
                        End If
                    End If
                Next
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Handler for the spec's PrimeCacheWithItems event. The objects arrive already built and go
    ''' straight into the committed cache.
    ''' </summary>
    Private Sub PrimeCacheWithItems(ByVal sender As Object, ByVal e As PrimeCacheEventArgs) Handles _objSpec.PrimeCacheWithItems
        Try
            ' Each item goes under its runtime type and replaces a cached copy. An exception skips
            ' the remaining items and is only logged.
            For Each nso As QUAVOVEXSpecObject In e.ItemsToPrime
                AddToCache(nso.GetType(), nso.EntityKey, nso, True)
            Next
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("PrimeCacheWithItems | {0}", ex.Message))
        End Try
    End Sub

#End Region

#Region " Publish "

    ''' <summary>
    ''' Creates an in-memory cache of QUAVOVEXSpecObject based off a spec model
    ''' </summary>        
    ''' <remarks></remarks>
    Public Sub PrimeCacheForPublishing(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        ' e.Argument(0) must hold a listener. The loads below use its Worker without a null check.
        _objListener = CType(e.Argument(0), ICacheProgress)

        _hasCancelled = False
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                PrimeCacheForPublishing(conn)

                ' The cancel is signalled through the listener's Cancel property rather than
                ' through e.Cancel, and the whole cache is cleared.
                If _hasCancelled Then
                    _objListener.Cancel = True
                    ClearCache()
                    Discard()

                Else
                    Commit()
                End If
                conn.Close()
            End Using
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("PrimeCacheForPublishing | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same order as the opening prime but with no progress messages or simulation. It
    ''' also loads every keyword and filters schedule links by Excluded.
    ''' </summary>
    Private Sub PrimeCacheForPublishing(ByVal conn As IDbConnection)

        PrimeCacheUsingRepository(Of JobDetails)(conn)
        If _hasCancelled Then Exit Sub

        PrimeCacheUsingRepository(Of Specification)(conn)
        PrimeCacheUsingRepository(Of SourceDocument)(conn)
        Dim sourceDocNames As List(Of String) = Read(Of SourceDocument).Select(Function(sd) sd.Title).ToList

        If _hasCancelled Then Exit Sub
        ' Only entities with Excluded False are loaded; preliminary entities get no exception
        ' here.
        PrimeCacheUsingRepository(Of Entity)(conn, predicate:=Function(f) f.Excluded = False)

        Dim allEntities As List(Of String) = (From ent In Read(Of Entity)()
                                           Select notation = FormatNotation(ent.GuidanceID, ent.Title, ent.DisplaySuffix)
                                           Order By notation).ToList

        PrimeCacheUsingRepository(Of Schedule)(conn)
        PrimeCacheUsingRepository(Of Classification)(conn)
        PrimeCacheUsingRepository(Of ClassificationItem)(conn)

        PrimeCacheUsingRepository(Of DrawingAndDocument)(conn)

        PrimeCacheUsingRepository(Of DrawingAndDocumentLinkInfo)(conn)
        PrimeCacheUsingRepository(Of Options)(conn)

        PrimeCacheUsingRepository(Of Label)(conn)
        PrimeCacheUsingRepository(Of Report)(conn)
        PrimeCacheUsingRepository(Of EntityReportLinkInfo)(conn)
        PrimeCacheUsingRepository(Of SourceDocumentCILinkInfo)(conn)
        PrimeCacheUsingRepository(Of SourceDocumentEntityLinkInfo)(conn)
        PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn, predicate:=Function(f) f.IsExcluded = False)
        PrimeCacheUsingRepository(Of ScheduleLinkInfo)(conn, predicate:=Function(f) f.IsExcluded = False)

        PrimeCacheUsingRepository(Of Space)(conn)
        PrimeCacheUsingRepository(Of SpaceEntityLinkInfo)(conn)

        PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn)
        PrimeCacheUsingRepository(Of UserGuidance)(conn)
        ' The full Keyword table is loaded here, where the opening prime loads only universal
        ' keywords.
        PrimeCacheUsingRepository(Of Keyword)(conn)
        PrimeCacheUsingRepository(Of ManufacturerLinkInfo)(conn)
        PrimeCacheUsingRepository(Of LocalSuggestedValue)(conn)
        PrimeCacheUsingRepository(Of Manufacturer)(conn)

        ''  When we update cache with initial data from spec the validation must be done also
        UpdateCacheWithValidate(conn)

        ' If a cancel was recorded during the loads, the method returns before polling the worker
        ' again.
        If _hasCancelled Then Exit Sub

        ' The worker is polled once more to catch a cancel pressed after the last per-row check.
        If _objListener.Worker.CancellationPending Then
            _hasCancelled = True
        End If

    End Sub

#End Region

#Region " Accept All "

    ''' <summary>
    ''' Any exception is caught and dropped without logging, so nothing is committed or discarded
    ''' after a failure.
    ''' </summary>
    Public Sub PrimeCacheForAcceptAll(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        _objListener = CType(e.Argument(0), ICacheProgress)

        _hasCancelled = False
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                PrimeCacheForAcceptAll(conn)

                If _hasCancelled Then
                    _objListener.Cancel = True
                    ClearCache()
                    Discard()

                Else
                    Commit()
                End If
                conn.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Progress is a fixed ladder with no messages: 1, 2, 5, 15, and 20 at the end. The listener
    ''' must not be Nothing.
    ''' </summary>
    Private Sub PrimeCacheForAcceptAll(ByVal conn As IDbConnection)

        _objListener.Worker.ReportProgress(1)
        PrimeCacheUsingRepository(Of JobDetails)(conn)

        If _hasCancelled Then Exit Sub
        PrimeCacheUsingRepository(Of Specification)(conn)
        _objListener.Worker.ReportProgress(2)
        PrimeCacheUsingRepository(Of SourceDocument)(conn)
        Dim sourceDocNames As List(Of String) = Read(Of SourceDocument).Select(Function(sd) sd.Title).ToList
        _objListener.Worker.ReportProgress(5)

        If _hasCancelled Then Exit Sub
        PrimeCacheUsingRepository(Of Entity)(conn, predicate:=Function(f) f.Excluded = False)

        Dim allEntities As List(Of String) = (From ent In Read(Of Entity)()
                                           Select notation = FormatNotation(ent.GuidanceID, ent.Title, ent.DisplaySuffix)
                                           Order By notation).ToList

        ' Entities are loaded by this point; the remaining types run without further progress
        ' until 20.
        _objListener.Worker.ReportProgress(15)
        PrimeCacheUsingRepository(Of Schedule)(conn)
        PrimeCacheUsingRepository(Of Classification)(conn)
        PrimeCacheUsingRepository(Of ClassificationItem)(conn)

        PrimeCacheUsingRepository(Of DrawingAndDocument)(conn)

        PrimeCacheUsingRepository(Of DrawingAndDocumentLinkInfo)(conn)
        PrimeCacheUsingRepository(Of Options)(conn)

        PrimeCacheUsingRepository(Of Label)(conn)
        PrimeCacheUsingRepository(Of Report)(conn)
        PrimeCacheUsingRepository(Of EntityReportLinkInfo)(conn)
        PrimeCacheUsingRepository(Of SourceDocumentCILinkInfo)(conn)
        PrimeCacheUsingRepository(Of SourceDocumentEntityLinkInfo)(conn)
        PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn, predicate:=Function(f) f.IsExcluded = False)
        PrimeCacheUsingRepository(Of ScheduleLinkInfo)(conn, predicate:=Function(f) f.IsExcluded = False)

        PrimeCacheUsingRepository(Of Space)(conn)
        PrimeCacheUsingRepository(Of SpaceEntityLinkInfo)(conn)

        PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn)
        PrimeCacheUsingRepository(Of UserGuidance)(conn)
        PrimeCacheUsingRepository(Of Keyword)(conn)
        PrimeCacheUsingRepository(Of ManufacturerLinkInfo)(conn)
        PrimeCacheUsingRepository(Of LocalSuggestedValue)(conn)
        PrimeCacheUsingRepository(Of Manufacturer)(conn)

        ''  When we update cache with initial data from spec the validation must be done also
        UpdateCacheWithValidate(conn)

        ' Reported after the validate rows, even when a cancel was recorded during the loads.
        _objListener.Worker.ReportProgress(20)

        If _hasCancelled Then Exit Sub

        If _objListener.Worker.CancellationPending Then
            _hasCancelled = True
        End If

    End Sub

#End Region

#Region " Load Cache Object | Checkout Operations "

    ''' <summary>
    ''' Retrieves an ObjectStore from the database by ID and places it in the SaveQueue
    ''' </summary>
    ''' <param name="objID">Guid</param>
    ''' <returns>ObjectStore</returns>
    ''' <remarks></remarks>
    Public Function PrimeObjectStoreByID(ByVal objID As Guid) As ObjectStore

        ' Reads one object store row and caches it, replacing a copy not queued for save. Returns
        ' Nothing when the ID has no row.
        Dim objObject As ObjectStore = Nothing

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

            Using repo As New ObjectStoreRepository(_objSpec, conn)
                conn.Open()
                objObject = repo.Get(objID)
                conn.Close()
            End Using

        End Using

        If objObject IsNot Nothing Then
            ' Cached under GetEntityKey(). Read and Remove must use the same key to find it again.
            Me.AddToCache(Of ObjectStore)(objObject.GetEntityKey(), objObject, True)
        End If

        Return objObject

    End Function

    ''' <summary>
    ''' Returns all the ObjectStores from the repository
    ''' </summary>
    ''' <returns>List of ObjectStore</returns>
    ''' <remarks></remarks>
    Public Function PrimeObjectStoreItems() As List(Of ObjectStore)

        ' Every object store replaces its cached copy, and the same list is returned to the
        ' caller.
        Dim lstObjects As New List(Of ObjectStore)

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
            Using repo As New ObjectStoreRepository(_objSpec, conn)
                lstObjects = repo.GetAll()
            End Using
        End Using

        For Each itm In lstObjects
            Me.AddToCache(Of ObjectStore)(itm.GetEntityKey(), itm, True)
        Next

        Return lstObjects

    End Function

#Region " Project Details "

    ''' <summary>
    ''' e.Argument holds the listener, then the editor type as a number. e.Result is True when
    ''' CreateFlag returned False.
    ''' </summary>
    Public Sub CacheProjectDetails(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        _hasCancelled = False
        _objListener = CType(e.Argument(0), ICacheProgress)
        ' Stays True when loading fails, so e.Result then becomes False.
        Dim refreshFlag As Boolean = True
        Dim projectDetailsEditorType As Integer = Convert.ToInt32(e.Argument(1))

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                ' Holds the value that CreateFlag returned; e.Result is its negation. For example,
                ' True from CreateFlag gives a result of False.
                refreshFlag = CacheProjectDetails(conn, projectDetailsEditorType)

                ' On cancel the editor's flag is removed again.
                If _hasCancelled Then
                    e.Cancel = True
                    RemoveGenericEditorFlag(projectDetailsEditorType)
                End If

                conn.Close()

            End Using
        Catch ex As CannotAccessSpecLocationException
            ' Failures to reach the spec or binary location pass to the worker's caller without
            ' removing the editor flag.
            Throw
        Catch ex As CannotAccessBinaryLocationException
            Throw
        Catch ex As Exception
            ' Any other failure removes the flag and is not passed on. For an unknown editor type,
            ' RemoveGenericEditorFlag throws again from this handler.
            RemoveGenericEditorFlag(projectDetailsEditorType)
        End Try

        ' Set on every path that reaches here, including after a caught failure.
        e.Result = Not refreshFlag
    End Sub

    ''' <summary>
    ''' Each supported editor type loads its data first, then creates its multiplayer flag and
    ''' returns that call's result. Only 0, 1, 3 and 6 are accepted. RemoveGenericEditorFlag uses
    ''' the same mapping, so the two must change together.
    ''' </summary>
    Private Function CacheProjectDetails(ByVal conn As IDbConnection,
                                         ByVal projectDetailsEditorType As Integer) As Boolean

        Try
            Select Case projectDetailsEditorType
                Case 0
                    ' JobDetails is reloaded over cached copies that are not queued for save.
                    Me.PrimeCacheUsingRepository(Of JobDetails)(conn, True)
                    Return _objSpec.MultiplayerManager.CreateFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsGeneral, False)
                Case 1

                    Me.PrimeCacheUsingRepository(Of Contract)(conn, True)
                    ' Contract rows are reloaded first; the spec's contract identifier is then
                    ' read from the store.
                    UpdateContractInfo(conn)
                    Return _objSpec.MultiplayerManager.CreateFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsContract, False)
                Case 3
                    ' The cached documents are cleared so that rows deleted in the store disappear
                    ' before the reload.
                    Me.ClearCache(Of DrawingAndDocument)()
                    Me.PrimeCacheUsingRepository(Of DrawingAndDocument)(conn)
                    Return _objSpec.MultiplayerManager.CreateFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsDrawingsDocuments, False)
                Case 6
                    Me.ClearCache(Of Space)()
                    Me.PrimeCacheUsingRepository(Of Space)(conn)
                    Return _objSpec.MultiplayerManager.CreateFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsLocations, False)
                Case Else
                    ' Any number outside the four cases lands here.
                    Throw New System.ComponentModel.InvalidEnumArgumentException("Project details enum argument invalid")
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the contract identifier straight from the store and sets it on the spec with change
    ''' notification suppressed.
    ''' </summary>
    Private Sub UpdateContractInfo(ByVal conn As IDbConnection)
        Dim identifier As String = Nothing

        ''  Get the contract info directly from the database
        Using specRepo As New SpecificationRepository(_objSpec, conn)
            identifier = specRepo.GetContractInfoByID(_objSpec.ID)
        End Using

        ' An empty or missing value leaves the spec's current value unchanged.
        If Not String.IsNullOrEmpty(identifier) Then
            _objSpec.SuppressPropertyChanged = True
            _objSpec.ContractInfo = identifier
            _objSpec.SuppressPropertyChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Must map the same numbers to the same flags as CacheProjectDetails, so that removing undoes
    ''' the creation.
    ''' </summary>
    Private Sub RemoveGenericEditorFlag(ByVal editorType As Integer)
        Select Case editorType
            Case 0
                _objSpec.MultiplayerManager.RemoveFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsGeneral)
            Case 1
                _objSpec.MultiplayerManager.RemoveFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsContract)
            Case 3
                _objSpec.MultiplayerManager.RemoveFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsDrawingsDocuments)
            Case 6
                _objSpec.MultiplayerManager.RemoveFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsLocations)
            Case Else
                Throw New System.ComponentModel.InvalidEnumArgumentException("Project details enum argument invalid")
        End Select
    End Sub

#End Region

#Region " LoadEntityIntoCache "

    ''' <summary>
    ''' Should be called on opening of an Worksection or Entity to be edited.  Loads all entities (and it's Classification)
    ''' belonging to the same system
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">Decimal ProgressValue, Entity</param>
    ''' <remarks></remarks>
    Public Sub LoadEntityIntoCache(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Worker handler. e.Argument holds the listener, then the entity to open.
        _hasCancelled = False
        _objListener = CType(e.Argument(0), ICacheProgress)
        Dim ent As Entity = CType(e.Argument(1), Entity)

        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Loading entity " & ent.ClauseTitleFull & " from " & _objSpec.URL)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                ' ent is passed ByRef and may be replaced by the instance freshly read from the
                ' store, which is what e.Result returns.
                LoadSystemIntoCache(conn, ent, True)

                ' On cancel the entity is checked in and only the add queue is discarded; cached
                ' rows stay.
                If _hasCancelled Then
                    e.Cancel = True
                    ent.Checkin()
                    Discard()
                End If
                conn.Close()
            End Using

            e.Result = ent

        Catch ex As Exception
            ' The entity is checked in on failure too, then the error is logged and passed on.
            ent.Checkin()
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("LoadEntityIntoCache | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    Public Sub PrimeSystemForDeletion(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        _hasCancelled = False
        _objListener = CType(e.Argument(0), ICacheProgress)
        Dim objSystem As Entity = CType(e.Argument(1), Entity)

        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Priming system " & objSystem.ClauseTitleFull & " from " & _objSpec.URL & " for deletion")

        Try
            ' Goes through the public overload with doCheckout False, forceRefresh False and
            ' showProgress True, so the listener set above is kept for progress.
            LoadEntityIntoCache(objSystem, False, False, True)

            If _hasCancelled Then
                e.Cancel = True
                objSystem.Checkin()
                Discard()
            End If

            e.Result = objSystem

        Catch ex As Exception
            objSystem.Checkin()
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("LoadEntityIntoCache | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point that loads into the committed cache rather than provisionally.
    ''' </summary>
    Public Sub LoadEntityIntoCache(ByRef objEntity As Entity, Optional ByVal doCheckout As Boolean = False, Optional ByVal forceRefresh As Boolean = False, Optional ByVal showProgress As Boolean = False)
        LoadEntityIntoCache(objEntity, False, doCheckout, forceRefresh, showProgress)
    End Sub

    ''' <summary>
    ''' Loads the entity, its classification chain and its keywords into the add queue marked
    ''' provisional, so Commit drops them. Nothing is checked out.
    ''' </summary>
    Public Sub LoadEntityIntoCacheProvisinally(ByRef objEntity As Entity)
        LoadEntityIntoCache(objEntity, True, False, False, False)
    End Sub

    ''' <summary>
    ''' Reloads system, manufacturer and schedule links. Then, for the entity and, if it is a system
    ''' outline, each of its members, it reloads the entity, its classification chain, the items on
    ''' the first three levels of its notation, and its keywords. Collected entities are checked out
    ''' at the end when doCheckout is set; otherwise each one's checkout information is refreshed.
    ''' </summary>
    Private Sub LoadEntityIntoCache(ByRef objEntity As Entity, ByVal makeProvisional As Boolean, ByVal doCheckout As Boolean, ByVal forceRefresh As Boolean, ByVal showProgress As Boolean)
        ' Only the deletion worker asks for progress; every other caller loads outside a worker.
        If Not showProgress Then
            _hasCancelled = False
            _objListener = Nothing
        End If
        Try
            Dim lstEntities As New List(Of Entity)
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()

                Dim currentValue As Decimal = Nothing
                ' With progress on, the title reads 'Removing <notation>' and 'Initialising' takes
                ' 5 steps of 1%.
                If showProgress AndAlso Not _objListener Is Nothing Then
                    _ProgressTitle = String.Format("Removing {0}", FormatNotation(objEntity.GuidanceID, objEntity.Title, objEntity.DisplaySuffix))

                    Me.ReportProgress(New KeyValuePair(Of String, Integer)("Initialising", 5), New List(Of String) From {"Initialising"}, currentValue)

                    If _hasCancelled Then Exit Sub

                End If

                Dim allEntitiesToRefresh As New List(Of Guid)

                ''  Remove previous links based on what we know is currently in cache
                Me.ClearCache(Of EntityParentSystemLinkInfo)()
                ' Only save-queued entries survive these clears, and only when the type has any
                ' queued.
                Me.ClearCache(Of ManufacturerLinkInfo)()
                Me.ClearCache(Of ScheduleLinkInfo)()

                ' Replace on, excluded system links left out; manufacturer and schedule links
                ' below keep replace off after their clear.
                PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn, True,
                                  Function(f) f.IsExcluded = False)

                PrimeCacheUsingRepository(Of ManufacturerLinkInfo)(conn)
                PrimeCacheUsingRepository(Of Manufacturer)(conn)

                PrimeCacheUsingRepository(Of ScheduleLinkInfo)(conn)

                ' Only a system outline brings its member clauses in. Any other entity is
                ' refreshed alone.
                If objEntity.Type = Entity.enumEntityType.SystemOutline Then

                    Dim systemID As Guid = objEntity.EntityID
                    Dim entParSysForSystem As List(Of Guid) =
                        (From epsl As EntityParentSystemLinkInfo In Me.Read(Of EntityParentSystemLinkInfo)()
                               Where epsl.SystemID = systemID
                               Select epsl.EntityID).ToList


                    Dim allLockedEntities As List(Of Guid) =
                        (From o As ICheckoutItem In _objSpec.MultiplayerManager.GetAllCheckoutsForOtherUsers(entParSysForSystem)
                               Select o.ID).ToList()

                    ' forceRefresh becomes True when at least one member is not checked out by
                    ' another user.
                    If entParSysForSystem.Except(allLockedEntities).Any Then
                        forceRefresh = True
                    End If

                    allEntitiesToRefresh.AddRange(entParSysForSystem)

                End If
                ' The entity itself is put first, so it is refreshed before its members and is
                ' counted in the progress total.
                allEntitiesToRefresh.Insert(0, objEntity.EntityID)

                Dim allEntitiesToRefreshCount As Integer = allEntitiesToRefresh.Count
                ' 20 points are split evenly across the list. For example, a system with three
                ' members gives four entries at 5 points each.
                Dim increment As Decimal = 20
                If allEntitiesToRefreshCount > 0 Then
                    increment = increment / allEntitiesToRefresh.Count
                End If
                For Each entID As Guid In allEntitiesToRefresh

                    Dim checkEntityID As Guid = entID
                    ' Reloads from the store unless the spec holds an unsaved copy. objEntity may
                    ' be replaced by the fresh instance when the IDs match.
                    Dim ent As Entity = CacheEntity(conn, objEntity, checkEntityID, makeProvisional)

                    ' Entities are collected for checkout in one batch at the end; otherwise their
                    ' checkout information is refreshed right away.
                    If doCheckout Then
                        lstEntities.Add(ent)
                    Else
                        ent.UpdateCheckedOutInformation()
                    End If

                    If showProgress AndAlso Not _objListener Is Nothing Then
                        Me.ReportProgress(increment, currentValue, allEntitiesToRefresh.IndexOf(entID) + 1, allEntitiesToRefreshCount, "Initialising")
                        If _hasCancelled Then Exit Sub
                    End If

                    ' The classification chain is loaded for the entity currently being processed.
                    CacheEntityClassificationItem(conn, ent, makeProvisional)

                    ''cache classification data
                    Dim entNotations As String() = objEntity.Notation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)
                    ' The split uses objEntity rather than ent, so every pass loads the same three
                    ' levels, and the notation must have at least three underscore-separated
                    ' parts. For 'A1_B2_C3_D4' the levels are A1, A1_B2 and A1_B2_C3.
                    Dim entityGroupNotation As String = entNotations(0)
                    Dim entitySubgroupNotation As String = String.Format("{0}_{1}", entNotations(0), entNotations(1))
                    Dim entityWorksectionNotation As String = String.Format("{0}_{1}_{2}", entNotations(0), entNotations(1), entNotations(2))


                    ' Replace is off, so items already cached, such as those
                    ' CacheEntityClassificationItem has just loaded, keep their instance.
                    Me.PrimeCacheUsingRepository(Of ClassificationItem)(conn, False,
                             Function(x)
                                 Return (x.Notation = entityGroupNotation OrElse
                                     x.Notation = entitySubgroupNotation OrElse
                                     x.Notation = entityWorksectionNotation)
                             End Function)

                    ''  Get the keywords for the prime entities only
                    CacheKeywordsForEntity(conn, ent, makeProvisional)
                Next

                'Just need to prime the contractors in the create from outline workflow
                '''' Fetch job specific contractor
                PrimeCacheUsingRepository(Of SourceDocumentEntityLinkInfo)(conn)


                ''  Checkout all entities that were cached here

                Entity.CheckoutEntities(lstEntities, _objSpec)

                conn.Close()
            End Using
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("LoadEntityIntoCache | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the validate actions for one system prelim, and all validate guidance, outside a
    ''' worker.
    ''' </summary>
    Public Sub ReloadValidateActionsForSystemPrelim(ByVal parentSystemPrelimID As Guid)
        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Reloading validate actions for entity " & parentSystemPrelimID.ToString & " from " & _objSpec.URL)
        _hasCancelled = False
        _objListener = Nothing

        Try

            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                CacheValidateActionsForSystemPrelim(conn, parentSystemPrelimID, False)
                conn.Close()
            End Using


        Catch ex As Exception

            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("ReloadValidateActionsForSystem | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites Title and Suffix on the given instances from the store, with change notification
    ''' suppressed. SingleOrDefault throws if two list entries share an ID, and an ID with no store
    ''' row leaves its entity unchanged.
    ''' </summary>
    Public Sub ResetEntityTitle(ByVal entities As List(Of Entity))
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()
                Dim ids As List(Of Guid) = (From ent As Entity In entities
                                           Select ent.EntityID).ToList
                Dim titles As New Dictionary(Of Guid, Tuple(Of String, String))

                Using repo As New EntityRepository(_objSpec, conn)
                    titles = repo.GetEntityTitles(ids)
                End Using

                For Each kvp In titles
                    Dim ide = kvp
                    Dim ent As Entity = entities.SingleOrDefault(Function(e) e.EntityID = ide.Key)
                    If ent IsNot Nothing Then
                        ent.SuppressPropertyChanged = True
                        ent.Title = ide.Value.Item1
                        ent.Suffix = ide.Value.Item2
                        ent.SuppressPropertyChanged = False
                    End If
                Next
                conn.Close()
            End Using

        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("ResetEntityTitle | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Compares the excluded flag of an entity to the current value of the associated entity/row
    ''' </summary>
    ''' <remarks></remarks>
    Public Function RefreshEntityExcludedFlags(ByVal entities As List(Of Entity)) As List(Of Guid)
        ' The function name doubles as the list of changed IDs. For example, take cached A, B and
        ' C. The store shows A now excluded and B unchanged, and has no row for C. A is updated,
        ' and C is marked excluded unless it is dirty, so the result is [A, C].
        RefreshEntityExcludedFlags = New List(Of Guid)
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()

                Dim entIds As List(Of Guid) =
                        (From e As Entity In entities Select e.EntityID).ToList
                Dim modifiedEntities As New Dictionary(Of Guid, Object())

                Using repo As New EntityRepository(_objSpec, conn)
                    modifiedEntities = repo.GetExcluedFlags(entIds)
                End Using

                For Each kvp In modifiedEntities
                    Dim ide = kvp
                    Dim ent As Entity = entities.SingleOrDefault(Function(e) e.EntityID = ide.Key)
                    ' The store returns three values per entity, in order: the excluded flag, the
                    ' last modified date and the last modified user ID.
                    Dim excludedFlag As Object = ide.Value(0)
                    Dim lastModifiedDate As Object = ide.Value(1)
                    Dim lastModifiedUserID As Object = ide.Value(2)

                    ' Compared late-bound as Object. The date and user are copied only when the
                    ' flag differs.
                    If ent IsNot Nothing AndAlso ent.IsExcluded <> excludedFlag Then
                        ent.SuppressPropertyChanged = True
                        ent.IsExcluded = excludedFlag
                        ent.LastModifiedDate = CType(lastModifiedDate, Date?)
                        ent.LastModifiedUserID = lastModifiedUserID
                        ent.SuppressPropertyChanged = False

                        RefreshEntityExcludedFlags.Add(ent.EntityID)
                    End If
                Next

                ' Counts differ when some IDs have no row. For example, 10 asked and 8 returned
                ' leaves 2 to mark excluded, unless they are dirty or already excluded.
                If modifiedEntities.Count <> entIds.Count Then
                    ''  Assume that entities that are missing from the db are deleted.  If not a db fragmentation could occur.
                    Dim missingEntityIds As List(Of Guid) =
                        (From ge As Guid In entIds
                            Where Not modifiedEntities.ContainsKey(ge)).ToList()

                    For Each eID In missingEntityIds
                        Dim id = eID
                        Dim ent As Entity = entities.SingleOrDefault(Function(e) e.EntityID = id)
                        If ent IsNot Nothing AndAlso Not ent.IsDirty AndAlso Not ent.IsExcluded Then
                            ent.SuppressPropertyChanged = True
                            ent.IsExcluded = True
                            ent.SuppressPropertyChanged = False

                            RefreshEntityExcludedFlags.Add(ent.EntityID)
                        End If
                    Next
                End If

                conn.Close()
            End Using

        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("RefreshEntityExcludedFlags | {0}", ex.Message))
            Throw ex
        End Try

        Return RefreshEntityExcludedFlags

    End Function


    ''' <summary>
    ''' Compares the excluded flag of a classification to the current value of the associated entity/row
    ''' </summary>
    ''' <remarks></remarks>
    Public Function RefreshClassificationExcludedFlags(ByVal classificationItems As List(Of ClassificationItem)) As List(Of Guid)
        RefreshClassificationExcludedFlags = New List(Of Guid)
        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)
                conn.Open()

                ' Only persisted items are asked about. Unsaved items have no store row and would
                ' otherwise count as missing.
                Dim ids As List(Of Guid) =
                         (From ci As ClassificationItem In classificationItems.Where(Function(f) f.IsPersisted = True)
                                Select ci.ClassificationItemID).ToList
                Dim modifiedItems As New Dictionary(Of Guid, Boolean)

                Using repo As New ClassificationItemRepository(_objSpec, conn)
                    modifiedItems = repo.GetExcluedFlags(ids)
                End Using

                For Each kvp In modifiedItems
                    Dim ide = kvp
                    Dim ci As ClassificationItem = classificationItems.SingleOrDefault(Function(e) e.ClassificationItemID = ide.Key)
                    If ci IsNot Nothing AndAlso ci.IsExcluded <> ide.Value Then
                        ci.SuppressPropertyChanged = True
                        ci.IsExcluded = ide.Value
                        ci.SuppressPropertyChanged = False

                        RefreshClassificationExcludedFlags.Add(ci.ClassificationItemID)
                    End If
                Next

                If modifiedItems.Count <> ids.Count Then
                    ''  Assume that entities that are missing from the db are deleted.  If not a db fragmentation could occur.
                    Dim missingCIIds As List(Of Guid) =
                        (From gci As Guid In ids
                            Where Not modifiedItems.ContainsKey(gci)).ToList()

                    For Each cID In missingCIIds
                        Dim id = cID
                        Dim ci As ClassificationItem = classificationItems.SingleOrDefault(Function(e) e.ClassificationItemID = id)
                        ' Unlike entities, missing items are marked excluded even when they are
                        ' dirty.
                        If ci IsNot Nothing AndAlso ci.IsExcluded = False Then
                            ci.SuppressPropertyChanged = True
                            ci.IsExcluded = True
                            ci.SuppressPropertyChanged = False

                            RefreshClassificationExcludedFlags.Add(ci.ClassificationItemID)
                        End If
                    Next
                End If
                conn.Close()
            End Using

        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("RefreshClassificationExcludedFlags | {0}", ex.Message))
            Throw ex
        End Try

        Return RefreshClassificationExcludedFlags

    End Function

    ''' <summary>
    ''' Loads all entities and respective classification and excludes/includes them
    ''' </summary>
    ''' <param name="conn">IDbConnection</param>
    ''' <param name="objEntity">Any entity by reference (to be assigned the parent entity from model)</param>
    ''' <remarks>If the boolean flag is set to true, the entity cache will bring back all the entities associated with it based on the parent entity passed in</remarks>
    Private Sub LoadSystemIntoCache(ByVal conn As IDbConnection, ByRef objEntity As Entity, Optional ByVal shouldCheckout As Boolean = True)
        ' Loads a system and each of its members into the committed cache, reporting progress, and
        ' optionally checks out the non-excluded ones. A full run reaches about 6 + 5 + 80 + 4 + 4
        ' = 99, because 'Building system' is reported twice.
        _ProgressTitle = String.Format("Opening {0}", FormatNotation(objEntity.GuidanceID, objEntity.Title, objEntity.DisplaySuffix))

        Dim objEntIDs As List(Of Guid)
        Dim objEntitiesToCheckout As New List(Of Entity)
        Dim increment As Decimal
        Dim value As Decimal = Nothing

        Dim actionText As String = "Getting"

        ' For example, four members give five entries in the clause phase, at 16 points each.
        Dim careAboutDict As New Dictionary(Of String, Integer) From {
            {"Opening system", 6},
            {"Getting latest version of system", 5},
            {"clauses", 80},
            {"Building system", 4}
        }
        ReportProgress(
            careAboutDict.Where(Function(f) f.Key = "Opening system").FirstOrDefault,
            New List(Of String) From {"Opening system"}, value, True)

        If _hasCancelled Then Exit Sub

        ReportProgress(
            careAboutDict.Where(Function(f) f.Key = "Getting latest version of system").FirstOrDefault,
            New List(Of String) From {"Getting latest version of system"}, value)

        If _hasCancelled Then Exit Sub

        ''  Remove previous links based on what we know is currently in cache
        Me.ClearCache(Of EntityParentSystemLinkInfo)()
        ' Five link types are cleared, keeping save-queued entries where any are queued, and are
        ' mostly reloaded with replace off, so queued copies stay ahead of store rows.
        Me.ClearCache(Of KeywordLinkInfo)()
        Me.ClearCache(Of ManufacturerLinkInfo)()
        Me.ClearCache(Of SpaceEntityLinkInfo)()
        Me.ClearCache(Of DrawingAndDocumentLinkInfo)()

        ''  Update the cache
        PrimeCacheUsingRepository(Of EntityParentSystemLinkInfo)(conn, False,
                                                                 Function(f) f.IsExcluded = False)

        PrimeCacheUsingRepository(Of KeywordLinkInfo)(conn, False,
                                                      Function(f) f.IsExcluded = False)

        PrimeCacheUsingRepository(Of ManufacturerLinkInfo)(conn)
        PrimeCacheUsingRepository(Of Manufacturer)(conn)

        PrimeCacheUsingRepository(Of SpaceEntityLinkInfo)(conn)
        ' Spaces replace cached copies; only their entity links were cleared above.
        PrimeCacheUsingRepository(Of Space)(conn, True)


        PrimeCacheUsingRepository(Of DrawingAndDocumentLinkInfo)(conn)


        ''  Get the entities associated with the system
        Dim systemID As Guid = objEntity.EntityID

        ' The system's members are taken from the link rows just reloaded.
        objEntIDs =
            (From ent As EntityParentSystemLinkInfo In Read(Of EntityParentSystemLinkInfo)()
                        Where ent.SystemID = systemID
                        Select ent.EntityID
                        ).ToList

        ''  Using the EntList sets up an initial list of entities to load and can be expanded on
        objEntIDs.Insert(0, objEntity.EntityID)

        Dim intEntCount As Integer = objEntIDs.Count
        increment = careAboutDict("clauses")

        ' After the insert the count is at least 1, so the clause weight is always divided here.
        If intEntCount > 0 Then increment = careAboutDict("clauses") / objEntIDs.Count
        For Each entID As Guid In objEntIDs

            Dim checkEntityID As Guid = entID
            ' ByRef again: objEntity becomes the fresh instance when it is reloaded.
            Dim objEntTest As Entity = CacheEntity(conn, objEntity, checkEntityID, False)

            ' Excluded members are still cached but are never checked out.
            If Not objEntTest.IsExcluded Then objEntitiesToCheckout.Add(objEntTest)


            ' The member's classification chain is cached without marking it provisional.
            CacheEntityClassificationItem(conn, objEntTest, False)

            Dim s As String = FormatNotation(objEntTest.GuidanceID, objEntTest.Title, objEntTest.DisplaySuffix)
            ' The message reads 'Getting clauses: i of n (notation)', and the call's result is
            ' also written into _hasCancelled.
            ReportProgress("clauses", increment, value, actionText, objEntIDs.IndexOf(entID) + 1, intEntCount, s)

            ' Keywords are loaded after the progress step, and a cancel recorded by it is tested
            ' only afterwards.
            CacheKeywordsForEntity(conn, objEntTest, False)

            If _hasCancelled Then Exit Sub
        Next

        ''' Fetch job specific contractor
        PrimeCacheUsingRepository(Of SourceDocumentEntityLinkInfo)(conn)

        ''  Prime the validate actions for the system prelim - required for gridview check box
        CacheValidateActionsForSystemPrelim(conn, systemID, False)

        ReportProgress(
            careAboutDict.Where(Function(f) f.Key = "Building system").FirstOrDefault,
            New List(Of String) From {"Building system"}, value)

        If _hasCancelled Then Exit Sub

        ''  Checkout all entities that were cached here
        If shouldCheckout Then
            ' Checks out the non-excluded entities, plus the universal keywords of those that are
            ' system outlines. The milestone path skips this.
            Entity.CheckoutEntities(objEntitiesToCheckout, _objSpec)
            Keyword.CheckoutUniversalKeywords(_objSpec, (From f In objEntitiesToCheckout Where f.Type = Entity.enumEntityType.SystemOutline).ToList)
        End If

        If _hasCancelled Then Exit Sub

        ReportProgress(
            careAboutDict.Where(Function(f) f.Key = "Building system").FirstOrDefault,
            New List(Of String) From {"Building system"}, value)

        If _hasCancelled Then Exit Sub

        Threading.Thread.Sleep(300)

        ' One last poll; without a listener the flag keeps its current value.
        If _objListener IsNot Nothing AndAlso _objListener.Worker.CancellationPending Then
            _hasCancelled = True
        End If
    End Sub

    ''' <summary>
    ''' Updates the primeentity cache with the associated entity from the model
    ''' </summary>
    ''' <param name="conn">IDbConnection</param>
    ''' <param name="parentEntity">The parent entity ref object from the model</param>
    ''' <param name="clauseId">Entity ID of the clause to be cached</param>
    ''' <param name="makeProvisional">Makes prov the cache results</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CacheEntity(ByVal conn As IDbConnection, ByRef parentEntity As Entity, ByVal clauseId As Guid, ByVal makeProvisional As Boolean) As Entity
        ''  Get the entity
        Dim currentEntity As Entity = _objSpec.GetEntityByID(clauseId)

        ' An unsaved in-memory copy is returned as it is. A missing or persisted one is replaced
        ' by the store's latest row.
        If currentEntity Is Nothing OrElse currentEntity.IsPersisted Then
            ''Get the latest version
            Using entRepo As New EntityRepository(_objSpec, conn)
                currentEntity = entRepo.Get(clauseId)

                ''Cache the entity
                If makeProvisional Then
                    ' Provisional loads go to the add queue, and others to the committed cache;
                    ' both replace an existing entry.
                    Me.Add(Of Entity)(currentEntity.EntityKey, currentEntity, True)
                Else
                    Me.AddToCache(Of Entity)(currentEntity.EntityKey, currentEntity, True)
                End If
                ' ByRef: the caller's reference is replaced by the fresh instance when it is the
                ' same entity.
                If parentEntity.EntityID = currentEntity.EntityID Then
                    parentEntity = currentEntity
                End If
                ' Marked after it is queued. Add and AddToCache ignore this flag, and only Commit
                ' acts on it.
                If makeProvisional Then currentEntity.MarkAsProvisional()

            End Using
        End If

        Return currentEntity
    End Function

    ''' <summary>
    ''' Walks from the entity's primary item up through ParentClassificationItemID, e.g. clause
    ''' item, worksection, subgroup, group, and stops at an item with no parent. Each level replaces
    ''' cached copies, or joins the add queue when provisional.
    ''' </summary>
    Private Function CacheEntityClassificationItem(ByVal conn As IDbConnection, ByVal entity As Entity,
                                                   ByVal makeProvisional As Boolean) As ClassificationItem
        ''  Cache the full classification tree for all entities
        If Not entity.PrimaryClassificationItem.IsPersisted Then
            ''  Entity may have just been added to model and we are opening a entity/worksection
            Return entity.PrimaryClassificationItem
        End If

        ' An unsaved primary item has already returned above, so every item read here has a store
        ' row to start from.
        Using ciRepo As New ClassificationItemRepository(_objSpec, conn)
            Dim ci As ClassificationItem = entity.PrimaryClassificationItem
            Dim ciID As Guid? = ci.ClassificationItemID
            While ciID.HasValue
                ci = ciRepo.Get(ciID.Value)
                If makeProvisional Then
                    Me.Add(Of ClassificationItem)(ci.EntityKey, ci, True)
                Else
                    Me.AddToCache(Of ClassificationItem)(ci.EntityKey, ci, True)
                End If
                ' A Nothing parent ID ends the loop at the top of the tree.
                ciID = ci.ParentClassificationItemID
            End While
        End Using

        Return entity.PrimaryClassificationItem
    End Function


    ''' <summary>
    ''' Loads the keywords whose parent is this entity, the links where the entity is the child, and
    ''' the links hanging off its own keywords. Provisional loads go to the add queue and are marked
    ''' provisional.
    ''' </summary>
    Private Sub CacheKeywordsForEntity(ByVal conn As IDbConnection, ByVal entity As Entity,
                                       ByVal makeProvisional As Boolean)
        ''  If the entity is a prelim and hasn't been saved then no keywords can exist
        If Not entity.IsPersisted Then Exit Sub

        ''  Get the keywords
        Dim rootKeywords As Keyword()
        Using keywordRepo As New KeywordRepository(_objSpec, conn)
            rootKeywords = keywordRepo.GetByParentEntityID(entity.EntityID)
        End Using

        Using repo As New KeywordLinkInfoRepository(_objSpec, conn)


            Dim kl As KeywordLinkInfo
            ' Links where this entity is the child, read before the root keywords are known.
            Dim rootInfos As List(Of KeywordLinkInfo) = repo.GetByChildEntityID(entity.EntityID).ToList
            Dim rootIds As New List(Of Guid)

            For Each rootKeyword As Keyword In rootKeywords
                If makeProvisional Then
                    Me.Add(Of Keyword)(rootKeyword.EntityKey, rootKeyword, True)
                Else
                    Me.AddToCache(Of Keyword)(rootKeyword.EntityKey, rootKeyword, True)
                End If
                If _hasCancelled Then Exit Sub
                rootIds.Add(rootKeyword.KeywordID)
            Next
            ' Links hanging off the entity's own keywords. With no root keywords, the array passed
            ' is empty.
            Dim linkedInfos As List(Of KeywordLinkInfo) = repo.GetByParentKeywordIDs(rootIds.ToArray).ToList
            ' Concat keeps duplicates, so a link in both lists is added twice, and the second add
            ' replaces the first under the same key.
            Dim linkedNodes As IEnumerable(Of KeywordLinkInfo) = rootInfos.Concat(linkedInfos)

            For Each kl In linkedNodes
                If makeProvisional Then
                    Me.Add(Of KeywordLinkInfo)(kl.EntityKey, kl, True)
                Else
                    Me.AddToCache(Of KeywordLinkInfo)(kl.EntityKey, kl, True)
                End If

                If makeProvisional Then kl.MarkAsProvisional()
                If _hasCancelled Then Exit Sub
            Next

        End Using
    End Sub


    ''' <summary>
    ''' Updates the primeentity cache with the validate actions associated to the system prelim
    ''' </summary>
    ''' <param name="conn">IDbConnection</param>
    ''' <remarks></remarks>
    Private Sub CacheValidateActionsForSystemPrelim(ByVal conn As IDbConnection, ByVal parentSystemPrelimId As Guid, ByVal makeProvisional As Boolean)
        ''  Populate the validate actions and guidance
        Using actionRepo As New ValidateActionRepository(_objSpec, conn)
            ' Actions of this system prelim replace cached copies, or join the add queue when
            ' provisional.
            Dim actions As IEnumerable(Of ValidateAction) = actionRepo.GetByParentSystemPrelimID(parentSystemPrelimId)
            For Each objAction As ValidateAction In actions
                If makeProvisional Then
                    Me.Add(Of ValidateAction)(objAction.EntityKey, objAction, True)
                Else
                    Me.AddToCache(Of ValidateAction)(objAction.EntityKey, objAction, True)
                End If

                If _hasCancelled Then Exit Sub
            Next
        End Using

        Using guideRepo As New ValidateGuidanceRepository(_objSpec, conn)
            ' Every validate guidance row is reloaded on each call, not just this prelim's.
            ' ParentSpec is set here because these rows bypass PrimeCacheUsingRepository.
            For Each objGuidance As ValidateGuidance In guideRepo.GetAll
                objGuidance.ParentSpec = _objSpec

                If makeProvisional Then
                    Me.Add(Of ValidateGuidance)(objGuidance.EntityKey, objGuidance, True)
                Else
                    Me.AddToCache(Of ValidateGuidance)(objGuidance.EntityKey, objGuidance, True)
                End If

                If _hasCancelled Then Exit Sub
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Replaces a cached copy unless the guidance is queued for save.
    ''' </summary>
    Public Sub AddUserGuidanceToCache(userGuidance As UserGuidance)
        Me.AddToCache(Of UserGuidance)(userGuidance.EntityKey, userGuidance, True)
    End Sub

#End Region

#Region " Load BaseDb Object "

    ''' <summary>
    ''' Loads the initial cache and attaches a work section as a cp object
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub LoadWorkSectionIntoCache(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Worker handler. e.Argument holds the listener, then the classification item.
        _hasCancelled = False
        _objListener = CType(e.Argument(0), ICacheProgress)
        Dim objClassificationItem As ClassificationItem = CType(e.Argument(1), ClassificationItem)
        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Loading worksection " & objClassificationItem.CAWSNotation & " " & objClassificationItem.Title & " from " & _objSpec.URL)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()
                ' Loads with checkout. On success nothing is committed here, unlike the schedule
                ' load.
                LoadWorkSectionIntoCache(conn, objClassificationItem, True)

                ' On cancel the item is checked in and only the add queue is discarded.
                If _hasCancelled Then
                    e.Cancel = True
                    objClassificationItem.Checkin()
                    Discard()
                End If

                conn.Close()
            End Using
            e.Result = objClassificationItem

        Catch ex As Exception
            ' Failures are logged and not passed on, so the worker completes without e.Result
            ' being set.
            objClassificationItem.Checkin()
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("LoadWorksectionInToCache | {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Creates an QUAVOVEXSpecObject of a schedule and adds it to cache
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub LoadScheduleIntoCache(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Worker handler. e.Argument holds the listener, then the schedule.
        _hasCancelled = False
        _objListener = CType(e.Argument(0), ICacheProgress)
        Dim objScheduleItem As Schedule = CType(e.Argument(1), Schedule)
        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Loading schedule " & objScheduleItem.Title & " from " & _objSpec.URL)

        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()
                LoadScheduleIntoCache(conn, objScheduleItem)

                ' On cancel the schedule is checked in and the queue discarded; on success Commit
                ' moves the queue into the cache.
                If _hasCancelled Then
                    e.Cancel = True
                    objScheduleItem.Checkin()
                    Discard()
                Else
                    Commit()
                End If
                conn.Close()
            End Using
            e.Result = objScheduleItem
        Catch ex As Exception
            ' Tested because the schedule came from a cast of the worker argument, which may be
            ' Nothing.
            If objScheduleItem IsNot Nothing Then
                objScheduleItem.Checkin()
            End If
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("LoadScheduleInToCache | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the initial cache and creates the work section which will be issued.  This should be run in a non-UI thread
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub LoadOutlineSpecIntoCache(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Here e.Argument is the listener itself.
        _hasCancelled = False
        _objListener = CType(e.Argument, ICacheProgress)
        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Loading system outline " & _objSpec.URL)


        Try
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(_objSpec.URL)

                conn.Open()
                LoadOutlineSpecIntoCache(conn)

                ' On cancel only the add queue is discarded; nothing is checked in and nothing is
                ' cleared.
                If _hasCancelled Then
                    e.Cancel = True
                    Discard()
                End If

                conn.Close()

            End Using

        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("LoadOutlineInToCache | {0}", ex.Message))
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the non-excluded entities, classification items and universal keywords, then shows
    ''' progress over the system outlines. It updates their checkout information, checks out their
    ''' universal keywords and creates the outline flag. The listener must not be Nothing.
    ''' </summary>
    Private Sub LoadOutlineSpecIntoCache(ByVal conn As IDbConnection)
        Dim value As Decimal = Nothing

        Dim actionText As String = "Building"

        Dim entitiesToCheckout As New List(Of Entity)
        ' The weights add up to 99: 5 + 1 + 83 + 10.
        Dim careAboutDict As New Dictionary(Of String, Integer) From {
            {"Opening outline specification", 5},
            {"Getting latest version", 1},
            {"clauses", 83},
            {"Building Outline Specification", 10}
        }
        _ProgressTitle = String.Format("Opening Outline Specification")

        ReportProgress(careAboutDict.First, New List(Of String) From {"Opening outline specification"}, value)

        If _hasCancelled Then Exit Sub

        ReportProgress(careAboutDict.Where(Function(f) f.Key = "Getting latest version").FirstOrDefault, New List(Of String) From {"Getting latest version"}, value)

        If _hasCancelled Then Exit Sub

        ' All the loading happens before the clause progress; that section is only a display pass
        ' over the outline notations.
        Me.PrimeCacheUsingRepository(Of Entity)(conn, predicate:=Function(f) f.Excluded = False)

        ' Only system outlines go into the progress list and the checkout steps below.
        Dim theEntities As List(Of Entity) = _
           (From ent In Read(Of Entity)()
            Where ent.Type = Entity.enumEntityType.SystemOutline).ToList

        Dim allEntityNotations As List(Of String) = (From ent In _
                                           theEntities Select notation = FormatNotation(ent.GuidanceID, ent.Title, ent.DisplaySuffix) Order By notation).ToList

        ' Every classification item is loaded, with no filter and replace off.
        PrimeCacheUsingRepository(Of ClassificationItem)(conn)

        PrimeCacheForUniversalKeyword(conn)

        ' For example, 166 outlines share 83 points at 0.5 each, shown as 'Building clauses: i of
        ' n (notation)'.
        ReportProgress(careAboutDict.Where(Function(f) f.Key = "clauses").FirstOrDefault, allEntityNotations, value, actionText)

        If _hasCancelled Then Exit Sub

        ReportProgress(careAboutDict.Where(Function(f) f.Key = "Building Outline Specification").FirstOrDefault, New List(Of String) From {"Building Outline Specification"}, value)

        If _hasCancelled Then Exit Sub

        ''  Check out all non pre-work section entities

        Entity.UpdateCheckoutInformation(_objSpec, theEntities)

        ' Checkout information is only refreshed for the outlines themselves, while their
        ' universal keywords are checked out.
        Keyword.CheckoutUniversalKeywords(_objSpec, theEntities)

        ' The outline flag is created even when the surrounding code later records a cancel.
        _objSpec.MultiplayerManager.CreateFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.ProjectDetailsOutline, True)

        Threading.Thread.Sleep(300)

        ' Dereferences the listener, which is why it must be set.
        If _objListener.Worker.CancellationPending Then _hasCancelled = True
    End Sub

#End Region

#End Region

#Region " UnitOfWork "

    ''' <summary>
    ''' Moves the add queue into the cache type by type. Provisional items are removed from the
    ''' queue, and the rest are added with replace on. Each item the cache accepts raises its add
    ''' notification, and finally the queue is emptied.
    ''' </summary>
    Public Function Commit() As Boolean
        Try
            ' ToList takes a snapshot of the types, so the loop does not enumerate the dictionary
            ' it changes.
            For Each objType As KeyValuePair(Of Type, Hashtable) In _objAddQueue.ToList
                If Not _objCache.ContainsKey(objType.Key) Then
                    _objCache.Add(objType.Key, New Hashtable(300))
                End If

                ''  Make a collection of items to be removed
                Dim lstKeyToRemove As New List(Of Object)

                ' Keys are gathered first and removed afterwards, because a Hashtable cannot be
                ' changed while it is being enumerated.
                Dim itemEnumerator As IDictionaryEnumerator = _objAddQueue.Item(objType.Key).GetEnumerator()
                While itemEnumerator.MoveNext()
                    Dim theQuavovexSpecItm As Object = itemEnumerator.Current
                    ' Current is a boxed DictionaryEntry, so Value and key are read late-bound.
                    If theQuavovexSpecItm.Value.IsProvisional Then
                        lstKeyToRemove.Add(theQuavovexSpecItm.key)
                    End If
                End While

                ''  Remove provisional items from the add queue
                For Each intKey As Object In lstKeyToRemove
                    ' Provisional items leave the queue without reaching the cache.
                    _objAddQueue.Item(objType.Key).Remove(intKey)
                Next

                ''Key is type, hash is a dictionary of key, QUAVOVEXSpec obj
                Dim lstHashData As List(Of Object) = (
                    From objItem As Object In _objAddQueue.Item(objType.Key).Cast(Of Object)() Select objItem).ToList

                ' Works from a list copy of the remaining entries.
                For Each objItem As Object In lstHashData
                    If objItem.Value.IsProvisional Then Continue For
                    ' The notification fires only when the cache accepted the item. A queued
                    ' object that is itself queued for save does not replace an existing cached
                    ' copy, unless it is a SystemEntity, and then no notification is raised.
                    If AddToCache(objType.Key, objItem.Key, CType(objItem.Value, QUAVOVEXSpecObject), True) Then
                        objItem.Value.RaiseAddNotification()
                    End If
                Next
            Next
        Catch ex As Exception
            ' Errors go only to the debug output. The queue is cleared regardless, so any items
            ' not yet moved are dropped with it.
            Debug.Write(ex.Message)
        End Try
        Me.ClearQueue()
    End Function

    Public Sub Discard()

        ' Every queued object must be a QUAVOVEXSpecObject. Keys are gathered across all types
        ' before the save list is told to discard them.
        Dim lstKeyToRemove As List(Of Integer) = (From nsoCollection As Hashtable In _objAddQueue.Values _
                                                            From specObjects As QUAVOVEXSpecObject In nsoCollection.Values _
                                                            Select specObjects.EntityKey).ToList

        ' Only the integer keys are handed over; the committed cache is not touched.
        _objSpec.SaveListManager.DiscardMany(lstKeyToRemove)

        ClearQueue()
    End Sub

    ''' <summary>
    ''' Queues an object under GetType(T). Returns False when the key is already queued and replace
    ''' is off.
    ''' </summary>
    Public Function Add(Of T)(ByVal key As Integer, ByVal newObject As Object,
                                ByVal replaceExistingObject As Boolean) As Boolean
        Return Me.Add(GetType(T), key, newObject, replaceExistingObject)
    End Function

    ''' <summary>
    ''' Writes only to the add queue. The object is not checked for IsInSaveQueue here, unlike in
    ''' AddToCache.
    ''' </summary>
    Friend Function Add(ByVal objType As Type, ByVal key As Integer, ByVal newObject As Object, ByVal replaceExistingObject As Boolean) As Boolean
        Dim success As Boolean = False
        If Not _objAddQueue.ContainsKey(objType) Then
            _objAddQueue.Add(objType, New Hashtable(300))
        End If
        ' The first object queued under a key stays unless the caller asks for replacement.
        If Not _objAddQueue.Item(objType).ContainsKey(key) Then
            _objAddQueue.Item(objType).Add(key, newObject)
            success = True
        Else
            If replaceExistingObject Then
                _objAddQueue.Item(objType).Remove(key)
                _objAddQueue.Item(objType).Add(key, newObject)
                success = True
            End If
        End If

        Return success
    End Function

    ''' <summary>
    ''' The bucket is the generic T, so rows of a derived type share their base type's bucket, e.g.
    ''' preliminary entities loaded as Entity.
    ''' </summary>
    Private Function AddToCache(Of T)(ByVal key As Integer, ByVal newObject As QUAVOVEXSpecObject,
                                      ByVal replaceExistingObject As Boolean) As Boolean
        Return AddToCache(GetType(T), key, newObject, replaceExistingObject)
    End Function

    ''' <summary>
    ''' Adds the newObject to the _objcache hashtable
    ''' </summary>
    ''' <param name="key">unique identifier (EntityKey)</param>
    ''' <param name="newObject">The nbsspecobject which implements the editor data model.  This object can carry "detail" which is not persisted in a
    ''' cp view (e.g. in memory only fields [paramSysID] or parent entity object)</param>
    ''' <param name="replaceExistingObject">Flag indicating if the existing object should by newObject</param>
    ''' <returns>Boolean flag indicating success</returns>
    ''' <remarks></remarks>
    Private Function AddToCache(ByVal objType As Type, ByVal key As Integer, ByVal newObject As QUAVOVEXSpecObject, ByVal replaceExistingObject As Boolean) As Boolean
        ' Outcomes: a new key is added. An existing key with replace on is swapped unless the new
        ' object is queued for save, but a SystemEntity is swapped even then. In every other case
        ' the existing entry stays and False is returned.
        Dim success As Boolean = False
        If Not _objCache.ContainsKey(objType) Then _objCache.Add(objType, New Hashtable(300))
        ' A new key is always added, whatever the replace flag and save-queue state.
        If Not _objCache.Item(objType).ContainsKey(key) Then
            _objCache.Item(objType).Add(key, newObject)
            success = True
        Else
            ' A queued-for-save object never replaces an existing entry here, so the cached
            ' instance stays.
            If replaceExistingObject AndAlso Not newObject.IsInSaveQueue Then
                _objCache.Item(objType).Remove(key)
                _objCache.Item(objType).Add(key, newObject)
                success = True
            ElseIf replaceExistingObject AndAlso TypeOf (newObject) Is SystemEntity AndAlso newObject.IsInSaveQueue Then
                ''  Exception for system entities in the save que being replaced by the latest version
                _objCache.Item(objType).Remove(key)
                _objCache.Item(objType).Add(key, newObject)
                success = True
            End If
        End If
        Return success
    End Function

    ''' <summary>
    ''' Removes a previously created QUAVOVEXSpecObject from _objCache or _objAddQueue hashtables
    ''' </summary>
    ''' <typeparam name="T">QUAVOVEXSpecObject type</typeparam>
    ''' <param name="key">Unique identifier</param>
    ''' <returns>Boolean flag indicating success</returns>
    ''' <remarks></remarks>
    Public Function Remove(Of T)(ByVal key As Integer) As Boolean
        ' Looks up T's bucket, which is folded to Entity for direct subclasses of Entity.
        Dim objType As Type = GetType(T)
        Return Remove(objType, key)
    End Function

    ''' <summary>
    ''' Uses each item's runtime type, which Remove folds into Entity for direct subclasses of
    ''' Entity.
    ''' </summary>
    Friend Sub RemoveMany(items As IEnumerable(Of QUAVOVEXSpecObject))
        For Each item In items
            Remove(item.GetType(), item.EntityKey)
        Next
    End Sub

    ''' <summary>
    ''' Removes from the cache, or from the add queue only if the cache lacked the key. Returns True
    ''' when something was removed.
    ''' </summary>
    Friend Function Remove(ByVal objType As Type, ByVal key As Integer) As Boolean
        Dim success As Boolean = False

        ' Folds one level only: a type whose base type is Entity is looked up under Entity.
        If objType.BaseType Is GetType(Entity) Then
            objType = objType.BaseType
        End If

        ' JobDetails is never removed through this method, from either store.
        If _objCache.ContainsKey(objType) AndAlso
            _objCache.Item(objType).ContainsKey(key) AndAlso
            objType IsNot GetType(JobDetails) Then
            _objCache.Item(objType).Remove(key)
            success = True
        End If

        ' The add queue is tried only when the cache removal did not happen.
        If success = False Then
            If _objAddQueue.ContainsKey(objType) AndAlso
                _objAddQueue.Item(objType).ContainsKey(key) AndAlso
                objType IsNot GetType(JobDetails) Then
                _objAddQueue.Item(objType).Remove(key)
                success = True
            End If
        End If

        Return success
    End Function

    ''' <summary>
    ''' Given a key returns an instance of an existing QUAVOVEXSpecObject based off an entity type and entity ID
    ''' </summary>
    ''' <typeparam name="T">Derived type from QUAVOVEXSpecObject</typeparam>
    ''' <param name="key">Unique ID assigned to each entity</param>
    ''' <returns>QUAVOVEXSpecobject or Nothing (if key cannot be found)</returns>
    ''' <remarks>This function should be used by any Editor type to pull it's Model object</remarks>
    Public Function Read(Of T)(ByVal key As Integer) As T
        ' The add queue is checked before the cache, so a pending object hides its committed copy.
        ' There is no subtype folding here, unlike Read(Of T)().
        Dim objType As Type = GetType(T)

        ' Returns Nothing when neither store has the key.
        If _objAddQueue.ContainsKey(objType) AndAlso
           _objAddQueue.Item(objType).ContainsKey(key) Then
            Return CType(_objAddQueue.Item(objType).Item(key), T)
        ElseIf _objCache.ContainsKey(objType) AndAlso _objCache.Item(objType).ContainsKey(key) Then
            Return CType(_objCache.Item(objType).Item(key), T)
        Else 'It can't be found, return default (Nothing)
            Return Nothing
        End If

    End Function


    ''' <summary>
    ''' Returns the queued and cached objects of a type. The sequences are lazy views over the
    ''' stores, so they reflect changes made before they are enumerated.
    ''' </summary>
    Public Function Read(Of T)() As IEnumerable(Of T)
        Dim objType As Type = GetType(T)
        Dim addQueueResults As IEnumerable(Of T)
        Dim cacheResults As IEnumerable(Of T)
        addQueueResults = New List(Of T)
        cacheResults = New List(Of T)

        ' A direct subclass of Entity reads the Entity bucket and filters it with OfType, so
        ' Read(Of SystemEntity) returns only the system entities.
        If objType.BaseType Is GetType(Entity) Then
            objType = GetType(Entity)
        End If

        ' Queued objects of the type are collected first.
        If _objAddQueue.Any AndAlso _objAddQueue.ContainsKey(objType) Then
            addQueueResults = _objAddQueue(objType).Values.
                        OfType(Of T)
        End If


        If _objCache.Any AndAlso _objCache.ContainsKey(objType) Then
            cacheResults = _objCache(objType).Values.OfType(Of T)
        End If

        ' Union drops repeats, so an object in both stores is returned once. When only one store
        ' has items, its sequence is returned unchanged.
        If addQueueResults.Count > 0 AndAlso cacheResults.Count > 0 Then
            Return addQueueResults.Union(cacheResults)
        ElseIf addQueueResults.Count Then
            Return addQueueResults
        Else
            Return cacheResults
        End If
    End Function

    ''' <summary>
    ''' Sometimes when adding entities and keywords to cache by factory, the save que items also
    ''' exist in the cache.  Sometimes when adding clauses to spec, the entity and keywords are not always
    ''' updated in the cache with the fresh items needed for the required data when adding a newly created
    ''' prelim to a system (T type will be either Entity and Keyword).
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <returns>a list of fresh (contains data from store and in-memory data) items</returns>
    ''' <remarks></remarks>
    Public Function ReadDirtyItems(Of T As QUAVOVEXSpecObject)() As List(Of T)
        ' Filters the combined queue and cache view to the objects flagged dirty.
        Dim items As IEnumerable(Of T) = Me.Read(Of T)().Where(Function(so) so.IsDirty = True)
        Return items.ToList()
    End Function

    ''' <summary>
    ''' Clears the _objCache dictionary
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearCache()
        ' Empties only the committed cache. The add queue is left for Commit or Discard.
        _objCache.Clear()
    End Sub

    ''' <summary>
    ''' Removes cached objects of T, keeping the ones queued for save when the save list holds any
    ''' of that type.
    ''' </summary>
    Public Sub ClearCache(Of T As QUAVOVEXSpecObject)(Optional ByVal predicate As Func(Of T, Boolean) = Nothing)

        Dim objType As Type = GetType(T)

        ' With no bucket for the type there is nothing to clear.
        If Not _objCache.ContainsKey(objType) Then Exit Sub

        ' When the save list holds any item of this type, only cached entries that are not queued
        ' for save and that match the predicate are removed.
        If _objSpec.SaveListManager.HasSaveItemsOfType(objType) Then

            Dim results As List(Of T) = (From objProvItm As T In _objCache.Item(objType).Values.Cast(Of Object)()
                                        Where objProvItm.IsInSaveQueue = False AndAlso
                                                  (predicate Is Nothing OrElse predicate.Invoke(objProvItm))
                                         Select objProvItm).ToList

            RemoveMany(results)
        Else
            ' Otherwise the whole bucket is dropped and the predicate is not applied.
            _objCache.Remove(objType)
        End If

    End Sub

    ''' <summary>
    ''' Removes the single cached entry that the ID maps to, with the same save-queue rule.
    ''' </summary>
    Public Sub ClearCache(Of T)(id As Guid)
        Dim objType As Type = GetType(T)

        If Not _objCache.ContainsKey(objType) Then Exit Sub
        ' The integer key is derived from the type and the Guid, in the same way cached entries
        ' are keyed.
        Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of T)(id)

        ' Queued-for-save entries of the type keep this key in the cache.
        If _objSpec.SaveListManager.HasSaveItemsOfType(objType) Then

            Dim results As List(Of QUAVOVEXSpecObject) = _
                     (From objProvItm As QUAVOVEXSpecObject In _objCache.Item(objType).Values.Cast(Of Object)()
                                         Where objProvItm.IsInSaveQueue = False AndAlso objProvItm.EntityKey = intKey
                                         Select objProvItm).ToList

            RemoveMany(results)
        Else
            _objCache.Item(objType).Remove(intKey)
        End If

    End Sub

    ''' <summary>
    ''' Clears the _objAddQueue dictionary
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearQueue()
        _objAddQueue.Clear()
    End Sub

    ''' <summary>
    ''' Advances the progress bar by the section's weight across its items and returns early on
    ''' cancel. The running total comes back through index.
    ''' </summary>
    Private Sub ReportProgress(ByVal section As KeyValuePair(Of String, Integer), ByVal reportItems As List(Of String), ByRef index As Decimal, Optional ByVal action As String = Nothing)
        Dim increment As Decimal = 0

        Dim sectionValue As Integer = section.Value

        ' With no action, the caller's list is cleared and refilled with the section key
        ' sectionValue times. For example, ('Opening job', 5) becomes five 1% steps, all reading
        ' 'Opening job...'.
        If String.IsNullOrEmpty(action) Then
            reportItems.Clear()
            For itemNumber As Integer = 1 To sectionValue
                reportItems.Add(section.Key)
            Next
        End If

        ' With an action, the weight is spread over the real items, e.g. 4 over 3 gives 1.333…
        ' each. An empty list reports nothing.
        If reportItems.Count > 0 Then
            increment = sectionValue / reportItems.Count
        Else
            increment = Decimal.Zero
        End If

        For Each reportItem In reportItems
            ' IndexOf gives the first match, so duplicates share a position. The return value
            ' overwrites _hasCancelled on every step, so a step that finds no pending cancel
            ' leaves it False even if it was True before.
            _hasCancelled = Me.ReportProgressToUI(increment, index, action, section.Key, reportItems.IndexOf(reportItem) + 1, reportItems.Count, reportItem)

            If _hasCancelled Then Exit Sub
        Next

    End Sub

    ''' <summary>
    ''' Reports one step of a section whose increment the caller has already computed, and records
    ''' the cancel result.
    ''' </summary>
    Private Sub ReportProgress(ByVal sectionName As String, ByVal increment As Decimal, ByRef index As Decimal,
                               ByVal action As String, ByVal itemIndex As Integer, ByVal itemsTotal As Integer, ByVal reportItem As String)
        _hasCancelled = ReportProgressToUI(increment, index, action, sectionName, itemIndex, itemsTotal, reportItem)

        If _hasCancelled Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Reports one step with no action or section, so the message is the item text followed by
    ''' '...'.
    ''' </summary>
    Private Sub ReportProgress(ByVal increment As Decimal, ByRef index As Decimal, ByVal itemIndex As Integer,
                               ByVal itemsTotal As Integer, ByVal reportItem As String)
        _hasCancelled = Me.ReportProgressToUI(increment, index, String.Empty, String.Empty, itemIndex, itemsTotal, reportItem)

        If _hasCancelled Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sends one progress step and returns True only when a cancel is pending.
    ''' </summary>
    Private Function ReportProgressToUI(ByVal increment As Decimal, ByRef index As Decimal,
                                        ByVal action As String, ByVal sectionName As String,
                                        ByVal itemIndex As Integer, ByVal totalItems As Integer, ByVal message As String) As Boolean
        ' With no listener it reports nothing and returns False.
        If _objListener Is Nothing Then Return False

        Dim reportMsg As String = String.Empty
        Dim percentage As Decimal = Math.Round(increment, 0)
        Dim sleepTime As Integer = 20

        ' A pending cancel returns before the index moves, so the caller's running total stays
        ' where it was.
        If _objListener.Worker.CancellationPending Then
            _hasCancelled = True
            Return True
        End If

        ' index is ByRef, so the callers' running totals advance here.
        index = index + increment

        ' With an action the message is 'Getting libraries: 2 of 3 (title)' and the pause is 5 ms.
        ' Without one it is 'text...' and the pause is 20 ms.
        If Not String.IsNullOrEmpty(action) Then
            reportMsg = String.Format("{0} {1}: {2} of {3} ({4})",
             action, sectionName, itemIndex, totalItems, message)
            sleepTime = 5
        Else
            reportMsg = message & "..."
        End If

        ' The first string is the title shared by the whole load, and the second is the step
        ' message. The percentage is CInt of the running total, which rounds .5 to the even
        ' number.
        _objListener.Worker.ReportProgress(CInt(index), New String() {_ProgressTitle, reportMsg})

        Threading.Thread.Sleep(sleepTime)

        Return False
    End Function
#End Region

#Region " Static Helpers  "

    ''' <summary>
    ''' Formats a normal notation to a flagged notation (Removes _USR, replaces _ with - and the ninth character with /), followed by the title and suffix
    ''' </summary>
    ''' <param name="strNotation">The notation to flag</param>
    ''' <returns>The flagged notation</returns>
    ''' <remarks></remarks>
    Public Shared Function FormatNotation(ByVal strNotation As String, ByVal strTitle As String, Optional ByVal strSuffix As String = Nothing) As String
        ' Example: ('A1_B2_C3_D4', 'Walls', 'Part 1') gives 'A1-B2-C3/D4 Walls Part 1'. Empty
        ' parts are skipped together with their separating space.
        Dim result As New System.Text.StringBuilder

        If Not String.IsNullOrEmpty(strNotation) Then
            ' Every occurrence is removed, e.g. 'A1_B2_C3_D4_USR' becomes 'A1_B2_C3_D4' before the
            ' underscores are replaced.
            If strNotation.Contains("_USR") Then strNotation = strNotation.Replace("_USR", "")
            strNotation = strNotation.Replace("_", "-")

            ' The ninth character becomes '/', so 'A1-B2-C3-D4' turns into 'A1-B2-C3/D4'.
            ' Notations of eight characters or fewer are kept as they are.
            If Not String.IsNullOrEmpty(strNotation) AndAlso strNotation.Length > 8 Then
                Mid(strNotation, 9, 1) = "/"
            End If

            result.Append(strNotation)
        End If

        ' The title gets a leading space even when the notation was empty; the trim below removes
        ' only trailing characters.
        If Not String.IsNullOrEmpty(strTitle) Then
            result.Append(" ")
            result.Append(strTitle)
        End If

        If Not String.IsNullOrEmpty(strSuffix) Then
            result.Append(" ")
            result.Append(strSuffix)
        End If

        Dim fullTitle As String = result.ToString()

        If Not String.IsNullOrEmpty(fullTitle) Then
            ' Trailing spaces and commas are removed, e.g. from a title that ends in ', ' with no
            ' suffix after it.
            fullTitle = fullTitle.TrimEnd(New Char() {" "c, ","c})
        End If

        Return fullTitle
    End Function


#End Region

End Class
