Imports System.ComponentModel
Imports System.Configuration
Imports System.Data.Common
Imports System.Data.SQLite
Imports QUAVOVEXLogging.Logging
Imports QUAVOVEXMultiplayerManager
Imports DorvaBex.Factories
Imports QUAVOVEXSpecificationUtil.Benchmarker

''' <summary>
''' Holds the pending changes of one specification in the order they will be written. Each item
''' pairs an object with an action, a transaction id, a save type and the editors that own it.
''' Discard drops an item once it has no editor ids left.
''' </summary>
Public Class SaveListManager

#Region " Properties"

    Private ReadOnly m_objSpec As Specification
    Private ReadOnly m_objSaveList As New List(Of SaveListItem)
    Private ReadOnly m_ProcessedItems As List(Of SaveListItem)
    ''' <summary>
    ''' Shared, so the counter and the transaction flag span every SaveListManager in the
    ''' process, not just this specification.
    ''' </summary>
    Private Shared _currentTransactionId As UInteger
    Private Shared _isInTransaction As Boolean

#End Region

#Region " Constructors"

    Public Sub New(ByVal objSpec As Specification)
        m_objSpec = objSpec
        m_ProcessedItems = New List(Of SaveListItem)
    End Sub

#End Region

#Region " Public Interface"

    ''' <summary>
    ''' The numeric values matter: CleanUpSaveQueue sorts by Action descending, so Delete (3) is
    ''' cleaned before SoftDelete (2), Update (1) and Create (0).
    ''' </summary>
    Public Enum ActionTypes
        Create = 0
        Update = 1
        SoftDelete = 2
        Delete = 3
        HardDelete = 3
    End Enum

    Public Function HasSaveItems() As Boolean
        Return m_objSaveList.Any()
    End Function

    Public Function HasSaveItems(ByVal editorId As Guid) As Boolean
        Return m_objSaveList.Any(
            Function(x)
                Return (Not x.EditorIDs Is Nothing AndAlso
                    x.EditorIDs.Contains(editorId))
            End Function)
    End Function

    Public Function HasSaveItemsOfType(ByVal itemType As Type)
        ' Compares the exact runtime type, so items whose object is a subclass of itemType
        ' don't match.
        Return m_objSaveList.Any(Function(sli) sli.Item.GetType = itemType)
    End Function

    Public Function HasSaveItemsOfTypeInEditor(ByVal itemType As Type, ByVal editorID As Guid)
        Return m_objSaveList.Any(
            Function(x)
                Return (Not x.EditorIDs Is Nothing AndAlso
                   x.EditorIDs.Contains(editorID) AndAlso
                       x.Item.GetType = itemType)
            End Function)
    End Function

    '''<summary>
    '''Checks if a given notationed object is in the save list (any action type)
    '''</summary>
    Public Function IsInSaveList(ByVal objectToTest As QUAVOVEXSpecObject) As Boolean

        ' Matches on EntityKey alone, whatever the object's type, action or editors.
        Return m_objSaveList.Where(Function(i) i.Item.EntityKey = objectToTest.EntityKey).Any

    End Function

    '''<summary>
    '''Checks if a given notationed object is in the save list (with the given action type)
    '''</summary>
    Public Function IsInSaveList(ByVal objectToTest As QUAVOVEXSpecObject, ByVal action As ActionTypes) As Boolean

        Dim l As List(Of SaveListItem) = m_objSaveList.Where(Function(i) i.Item.EntityKey = objectToTest.EntityKey AndAlso i.Action = action).ToList

        Return l.Any
    End Function

    ''' <summary>
    ''' Retreives all editor save items if an editorId is provided.
    ''' </summary>
    ''' <param name="editorId">The Id of the Editor.</param>
    ''' <returns>A list of items to save for a given editor.</returns>
    Public Function GetEditorSaveItems(ByVal editorId As Guid) As List(Of SaveListItem)
        ' Excluded objects are left out here, but they stay queued and HasSaveItems still
        ' counts them.
        Return m_objSaveList.Where(
            Function(x)
                Return (Not x.EditorIDs Is Nothing AndAlso
                    x.EditorIDs.Contains(editorId) AndAlso
                    Not x.Item.IsExcluded)
            End Function).ToList
    End Function

    Public Function GetAllEditorIdsFromSaveList() As List(Of Guid)
        Return m_objSaveList.SelectMany(
                    Function(f) f.EditorIDs).Distinct().ToList
    End Function

    '''<summary>
    '''Add an object to the save list
    '''</summary>
    Public Sub AddToSaveList(ByVal objectToQueue As QUAVOVEXSpecObject,
                            ByVal action As ActionTypes,
                            ByVal savelistItemType As SaveListItemType)
        AddToSaveList(objectToQueue, action, GetNextTransactionId(), New List(Of Guid), savelistItemType)
    End Sub

    Public Sub AddToSaveList(ByVal objectToQueue As QUAVOVEXSpecObject,
                            ByVal action As ActionTypes,
                            ByVal editorIDs As List(Of Guid),
                            savelistItemType As SaveListItemType)
        AddToSaveList(objectToQueue, action, GetNextTransactionId(), editorIDs, savelistItemType)
    End Sub

    ''' <summary>
    ''' Both public overloads end here, and each public call takes a new id from
    ''' GetNextTransactionId first.
    ''' </summary>
    Private Sub AddToSaveList(ByVal objectToQueue As QUAVOVEXSpecObject,
                             ByVal action As ActionTypes,
                             ByVal transactionId As UInteger,
                             ByVal editorIDs As List(Of Guid),
                             saveListItemType As SaveListItemType)

        ' An item is unique per EntityKey and action. Queuing the same action again for a
        ' queued key does nothing, while a different action for the same key adds a second
        ' item.
        If Not IsInSaveList(objectToQueue, action) Then

            'Create a save list item object
            Dim sli As New SaveListItem(objectToQueue, action, transactionId, editorIDs, saveListItemType)

            'Add the item to the save list
            If sli.ListensToPropertyChanged Then
                'If we are saving cache or an entity, chuck it at the end of the list
                m_objSaveList.Add(sli)
            Else
                'If its a more basic object then chuck it at or near the front of the list
                Dim index As Integer = m_objSaveList.FindLastIndex(Function(sli_) Not sli_.ListensToPropertyChanged)
                ' Non-listening items stay in a block at the front, in arrival order. Example:
                ' with [A, B, C] where only C listens, FindLastIndex gives 1 and the new item
                ' goes in at 2, before C. On an empty list, or one with only listening items,
                ' -1 maps to position 0.
                Dim position As Integer = If(index = -1, 0, index + 1)
                m_objSaveList.Insert(position, sli)
            End If

            ' Only editor saves switch the reminder on; structural and cache items are queued
            ' silently.
            If saveListItemType = SaveListItemType.Editor Then
                'if we are saving editor data (rather than cache) - we want to let the user know changes have been made
                StartReminder()
            End If

            '.. notify the save list minimizer
            SaveListMinimizer.Minimize(m_objSaveList, sli.Item.EntityKey)

        End If

    End Sub

    Public Enum TransactionState
        Busy
        Success
        Failed
    End Enum

    ''' <summary>
    ''' Saves an editors changes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">The event arguments for the BackgroundWorker.
    ''' Providing the listener, the editor id and the editor name</param>
    Public Sub SaveEditorAsync(sender As Object, e As DoWorkEventArgs)
        ' Runs on a BackgroundWorker. e.Result lets the caller tell success from a busy
        ' database and from a failure.
        Try

            'Get any arguments passed to async process
            Dim listener As ICacheProgress = e.Argument(0)
            ' e.Argument must be indexable and hold, in this order, the listener, the editor
            ' id and the editor name.
            Dim editorId As Guid = e.Argument(1)
            Dim editorName As String = e.Argument(2)

            'Save editor now...
            SaveEditor(listener, editorId, editorName)

            e.Result = TransactionState.Success

        Catch sqle As SQLiteException When sqle.ResultCode = SQLiteErrorCode.Busy

            e.Result = TransactionState.Busy

        Catch ex As Exception

            'Log the error..
            WriteLogEntry(enumItemSeverity.ProductionError,
                          String.Format("Fatal error occurred during Save Editor - {0}", ex.StackTrace))

            e.Result = TransactionState.Failed

        End Try

    End Sub

    '''<summary>
    '''Saves an editors changes
    '''</summary>
    Public Sub SaveEditor(listener As ICacheProgress, editorId As Guid, editorName As String)

        ' Get any and all editor ids that are associated to provided editor id.
        Dim editorIDs As List(Of Guid) = New Guid() {editorId}.ToList

        'Clear any items that we may have processed before
        m_ProcessedItems.Clear()

        'if the save list is empty then there is nothing to do
        If m_objSaveList.Count = 0 Then Exit Sub

        ' Only editor-type items owned by this editor are taken. An item shared with other
        ' editors is written here too, and CleanUpSaveQueue then takes it off the queue for
        ' all of them.
        Dim dirtyItems As List(Of SaveListItem) = m_objSaveList.Where(
             Function(sli)
                 Return _
                     sli.SaveItemType = SaveListItemType.Editor AndAlso
                     sli.EditorIDs.Contains(editorId)
             End Function).ToList

        'if there are no dirty items for this editor - there is nothing to save
        If dirtyItems.Count = 0 Then Exit Sub

        ' The fixed editors get a fixed caption and any other id uses the passed name. This
        ' first report at 10 percent is where the range filled by ReportSaveProgress starts.
        Select Case editorId
            Case m_objSpec.JobDetailsEditorId
                If listener IsNot Nothing Then listener.Worker.ReportProgress(10, New String() {"Saving General job details", String.Empty})

            Case m_objSpec.DocumentsEditorId
                If listener IsNot Nothing Then listener.Worker.ReportProgress(10, New String() {"Saving Documents", String.Empty})

            Case m_objSpec.SpaceEditorId
                If listener IsNot Nothing Then listener.Worker.ReportProgress(10, New String() {"Saving Spaces", String.Empty})

            Case Else
                If listener IsNot Nothing Then listener.Worker.ReportProgress(10, New String() {String.Format("Saving {0}", editorName), String.Empty})

        End Select

        'Prime entity cache with parent system links...
        m_objSpec.CacheAccessor.PrimeEntityParentSystemAndEntityParentKeywordLinks()

        ' dirtyItems is a snapshot. When removals were started, the list is read again so that
        ' whatever they queued for this editor is saved too.
        Dim appendedEntities As Boolean = AppendEntitiesToRemove(dirtyItems, editorIDs)

        'We need to regather all the save items that relate to the object.
        If appendedEntities Then dirtyItems = m_objSaveList.Where(
             Function(sli)
                 Return _
                     sli.SaveItemType = SaveListItemType.Editor AndAlso
                     sli.EditorIDs.Contains(editorId)
             End Function).ToList

        'Save the editor
        Save(listener, dirtyItems, editorIDs)

    End Sub

    ''' <summary>
    ''' Saves all unsaved items.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">the event arguments for the BackgroundWorker containing the listener</param>
    Public Sub SaveAllAsync(sender As Object, e As DoWorkEventArgs)

        Try

            'Get any arguments passed to async process
            Dim listener As ICacheProgress = e.Argument

            'Save editor now...
            SaveAll(listener)

            e.Result = TransactionState.Success

        Catch si As SQLiteException When si.ResultCode = SQLiteErrorCode.Busy

            e.Result = TransactionState.Busy

        Catch ex As Exception

            'Log the error..
            WriteLogEntry(enumItemSeverity.ProductionError,
                          String.Format("Fatal error occurred during save all - {0}", ex.StackTrace))

            e.Result = TransactionState.Failed

        End Try

    End Sub

    '''<summary>
    '''Saves all changes from all editors
    '''</summary>
    Public Sub SaveAll(listener As ICacheProgress)

        'If we want to save all then do not append any editor ids to save as we want everything to be pushed through.
        ' Otherwise the save list items with no specified editor ids get logged as already saved
        Dim editorIDS As List(Of Guid) = New Guid() {Guid.Empty}.ToList

        'Clear any items that we may have processed before
        m_ProcessedItems.Clear()

        'if the save list is empty then there is nothing to do
        If m_objSaveList.Count = 0 Then
            'If we are in the database busy processing loop then
            ' it is possible that all items were saved by the individual editor.
            Exit Sub
        End If

        ' No editor filter applies here. The live save list itself goes to Save, so anything
        ' AppendEntitiesToRemove queues is written in the same pass.
        If listener IsNot Nothing Then listener.Worker.ReportProgress(10, New String() {"Saving all unsaved changes...", "Saving..."})

        'Prime entity cache with parent system links...
        m_objSpec.CacheAccessor.PrimeEntityParentSystemAndEntityParentKeywordLinks()

        'Analyse the list of items to save and append the entity reference for the save list item
        ' for any entity items whose type has been changed.
        AppendEntitiesToRemove(m_objSaveList)

        'Save everything
        Save(listener, m_objSaveList, Nothing, SaveListItemType.Editor, True)

    End Sub

    ''' <summary>
    ''' Saves the given structural editor items into the db.
    ''' </summary>
    Public Sub SaveStructure()
        ' The cache commit runs before the empty check, so it happens even when nothing is
        ' queued. No listener is passed, so a structural save reports no progress and can't be
        ' cancelled.
        Try

            'Clear any items that we may have processed before..
            m_ProcessedItems.Clear()

            'Commit the schedule work sheet
            m_objSpec.CacheAccessor.Commit()

            'if the save list is empty then there is nothing to do
            If m_objSaveList.Count = 0 Then Exit Sub

            'Get all structural save items...
            Dim saveItems As List(Of SaveListItem) = m_objSaveList.Where(Function(sli) sli.SaveItemType = SaveListItemType.Structural).ToList

            'if there are no structural save items then there is nothing to save
            If saveItems.Count = 0 Then Exit Sub

            'Save all dirty structural model items...
            Save(Nothing, saveItems, Nothing, SaveListItemType.Structural)

        Catch sqlEx As SQLiteException

            'Check the code to see if a save structure is still in process...
            ' 5 = DB is busy processing.
            ' This will occur if the user is attempting a multiple editor save
            ' or a save all process
            '
            'Begin tranny no longer fails when a save all or save editor is in process.
            ' As such the only time we should see a sql error indicating the db is busy is when doing a full save
            If sqlEx.ResultCode = SQLiteErrorCode.Busy Then
                SaveStructure()
            Else
                Throw
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Builds a display name for every id. The first match wins, in this order: fixed editors,
    ''' entities, schedules, classification items. An id with no match maps to an empty string,
    ''' which ReportSaveProgress treats as no title. Ids must be distinct, because
    ''' Dictionary.Add throws on a repeat.
    ''' </summary>
    Private Function GetEditorNames(ByVal editorIDs As List(Of Guid)) As Dictionary(Of Guid, String)

        Dim editorNames As New Dictionary(Of Guid, String)

        For Each id As Guid In editorIDs

            'Retreive the editor to obtain its name
            If m_objSpec.JobDetailsEditorId = id Then
                editorNames.Add(id, "Job Details")
                Continue For
            End If

            If m_objSpec.DocumentsEditorId = id Then
                editorNames.Add(id, "Documents")
                Continue For
            End If

            If m_objSpec.SpaceEditorId = id Then
                editorNames.Add(id, "Spaces")
                Continue For
            End If

            If m_objSpec.ScopeEditorID = id Then
                editorNames.Add(id, "Outline Specification")
                Continue For
            End If

            Dim ent = m_objSpec.CacheAccessor.Read(Of Entity).Where(Function(e) e.EntityID = id).FirstOrDefault

            If ent IsNot Nothing Then
                editorNames.Add(id, String.Format("{0} {1}", ent.FormatedNotation, ent.ClauseTitleFull))
                Continue For
            End If

            Dim sch = m_objSpec.CacheAccessor.Read(Of Schedule).Where(Function(e) e.ScheduleID = id).FirstOrDefault

            If sch IsNot Nothing Then
                editorNames.Add(id, String.Format("{0} {1}", sch.CAWSNotation, sch.Title))
                Continue For
            End If

            Dim clss = m_objSpec.CacheAccessor.Read(Of ClassificationItem).Where(Function(e) e.ClassificationItemID = id).FirstOrDefault

            If clss IsNot Nothing Then
                editorNames.Add(id, String.Format("{0} {1}", clss.FormatedNotation, clss.Title))
                Continue For
            End If

            'We don't have a name so create a null entry.
            editorNames.Add(id, String.Empty)

        Next
        Return editorNames
    End Function

    ''' <summary>
    ''' Saves save list items and unloads their object.
    ''' </summary>
    Private Sub Save(listener As ICacheProgress,
                        saveItems As List(Of SaveListItem),
                        Optional editorIds As List(Of Guid) = Nothing,
                        Optional saveType As SaveListItemType = SaveListItemType.Editor,
                        Optional isSaveAll As Boolean = False)
        'Comparators used when reporting progress
        Dim currentGuid As Guid = Guid.Empty
        Dim currentEditorTitle As String = String.Empty

        Dim processedEditors As Integer = 0

        ' Counts distinct first editor ids. All items with no editor id count as one group
        ' under Guid.Empty. Example: first ids A, B, A and none give 3.
        Dim totalEditors = (From sli In saveItems
                            Select sli.EditorIDs.FirstOrDefault Distinct).Count

        ' Names are looked up once, before the transaction opens, and only for the items
        ' passed in.
        Dim editorNameDictionary = GetEditorNames(saveItems.SelectMany(Function(sli) sli.EditorIDs).Distinct.ToList)

        'Get a write able DB connection
        Using conn As SQLiteConnection = ConnectionFactory.GetIDBConnection(m_objSpec.URL)
            Try

                'Pre Saveitemtype Check
                conn.Open()

                ' A non-numeric setting throws here, before the transaction begins, and the
                ' outer handler closes the connection.
                conn.DefaultTimeout = CInt(ConfigurationManager.AppSettings("DefaultSQLiteDBTimeout"))

                ' Every item write goes through this one transaction, so a failure or a cancel
                ' undoes all writes of this save together.
                Dim trans As SQLiteTransaction = conn.BeginTransaction()

                Using trans

                    Try

                        'Some times entities can keep their cleaned up suffix after a save or delete all.
                        ' Since we do not bother appending the suffix associated entities that are in save list 
                        ' and their editors.
                        ' we do a final check whether pre saveItemtype or some other nasty part of a delete operation 
                        ' has left an invalid suffix on an entity.
                        If (Not m_objSpec.IsOfficeMasterEditor AndAlso CleanUpTypes(conn, saveItems, editorIds, saveType)) Then
                            ' The suffix cleanup may change or queue items, so the working set
                            ' is rebuilt from the live list. It becomes all structural items,
                            ' the whole list for save all, or editor items that share any of
                            ' editorIds. When none of these applies, the set passed in is
                            ' kept.
                            If saveType = SaveListItemType.Structural Then
                                saveItems = m_objSaveList.Where(Function(sli) sli.SaveItemType = SaveListItemType.Structural).ToList
                            ElseIf isSaveAll Then
                                saveItems = m_objSaveList
                            ElseIf editorIds IsNot Nothing Then
                                saveItems = m_objSaveList.Where(Function(sli) sli.SaveItemType = SaveListItemType.Editor AndAlso
                                                                    sli.EditorIDs.Intersect(editorIds).Any).ToList
                            End If
                        End If

                        'Get all items that need to be saved...
                        Dim itemsToSave As List(Of SaveListItem) =
                                saveItems.OrderBy(Function(sli) sli.EditorIDs.FirstOrDefault).ToList

                        'Get a write able DB command
                        Using cmd As SQLiteCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, String.Empty, conn, trans)

                            ' The items are sorted by first editor id so that each editor's
                            ' items sit together, and processedEditors then rises once per
                            ' editor. Example: first ids A, B, A become A, A, B and count 1,
                            ' 1, 2 against totalEditors 2; unsorted they would count 3. Items
                            ' with no editor share Guid.Empty, so they sort first and don't
                            ' raise the count, since currentGuid also starts at Guid.Empty.
                            ' Cancellation is checked only after an item is written.
                            For Each item As SaveListItem In itemsToSave

                                'Save the item to the DB
                                WriteToDb(item, conn, trans, cmd)

                                'Add to the processed item queue
                                m_ProcessedItems.Add(item)

                                'increment the report when a new editor is saved.
                                If currentGuid <> item.EditorIDs.FirstOrDefault Then

                                    currentGuid = item.EditorIDs.FirstOrDefault

                                    'Get editor name..
                                    If editorNameDictionary.ContainsKey(currentGuid) Then
                                        ' An editor that first appears after the rebuild has
                                        ' no entry, so the previous title is kept.
                                        currentEditorTitle = editorNameDictionary(currentGuid)
                                    End If

                                    processedEditors += 1
                                End If

                                'lets tell the world how we are going.. only if we are provided a valid listener
                                ReportSaveProgress(listener, itemsToSave.IndexOf(item) + 1, itemsToSave.Count, processedEditors, totalEditors, currentEditorTitle)

                                'munted save all
                                If listener IsNot Nothing AndAlso listener.Worker.CancellationPending Then Exit For

                            Next

                        End Using

                        'let the user know that we are tying things up
                        If listener IsNot Nothing AndAlso Not listener.Worker.CancellationPending Then
                            ' Once the loop ends without a cancel, the cancel option is turned
                            ' off. A cancel that lands before the check below still rolls
                            ' back.
                            listener.SetCancelEnabled(False)
                            If listener IsNot Nothing AndAlso isSaveAll Then listener.Worker.ReportProgress(90, New String() {"Saving all unsaved changes...", "Finalising..."})

                        End If

                        ' Written items become durable only at this commit. A pending cancel
                        ' here rolls back every item written so far.
                        If listener IsNot Nothing AndAlso listener.Worker.CancellationPending Then
                            trans.Rollback()
                            m_ProcessedItems.Clear()
                        Else
                            trans.Commit()
                            If listener IsNot Nothing AndAlso isSaveAll Then listener.Worker.ReportProgress(99, New String() {"Saving all unsaved changes...", "Finalising..."})

                        End If

                    Catch ex As Exception
                        ' Any failure inside the transaction rolls back and rethrows.
                        ' CleanUpBinaryFile and CleanUpSaveQueue are then skipped, so the save
                        ' list keeps every item.
                        trans.Rollback()
                        Throw ex
                    Finally
                        trans.Dispose()
                    End Try

                End Using

                'Close connection
                conn.Close()

                ' Must run before CleanUpSaveQueue. For save all, saveItems is the live save
                ' list, and the queue cleanup removes processed items from it. Passing False
                ' confirms action items without checking anything in.
                CleanUpBinaryFile(saveItems, False)

                'Clean up the save queue
                CleanUpSaveQueue()

            Catch ex As Exception
                If conn IsNot Nothing Then conn.Close()
                Throw ex
            End Try

        End Using

    End Sub

    '''<summary>
    '''Saves a item out to the db
    '''</summary>
    Private Sub WriteToDb(ByVal saveQueueItem As SaveListItem,
                          ByVal dbConnection As IDbConnection,
                          ByVal dbTransaction As IDbTransaction,
                          ByVal dbCommand As IDbCommand)

        ' A repository is resolved from the item's EntityType and disposed after each item.
        ' All writes share the caller's connection, transaction and command.
        Using repository = clsRepositoryFactory.GetRespositoryForObject(saveQueueItem.Item.EntityType,
                                                                            m_objSpec,
                                                                            dbConnection)

            Select Case saveQueueItem.Action

                Case ActionTypes.Create
                    ' Skips a second Create for a key already created in this save. The
                    ' current item is added to m_ProcessedItems only after this call, so the
                    ' first Create for a key always goes through.
                    Dim matchingItems = From i In m_ProcessedItems
                                        Where i.Item.EntityKey = saveQueueItem.Item.EntityKey AndAlso i.Action = ActionTypes.Create

                    'Perform an add on the repository..
                    If Not matchingItems.Any Then repository.Add(saveQueueItem.Item, dbTransaction, dbCommand)

                Case ActionTypes.Delete
                    'Delete the item
                    repository.Delete(saveQueueItem.Item, dbTransaction, dbCommand)

                ' A soft delete is written as an update of the item's current state.
                Case ActionTypes.Update, ActionTypes.SoftDelete
                    'Update the item
                    repository.Update(saveQueueItem.Item, dbTransaction, dbCommand)

            End Select

        End Using

    End Sub

    ''' <summary>
    ''' Controls reporting to the front end.
    ''' </summary>
    ''' <param name="listener">The reporter.</param>
    ''' <param name="index">The current index in the save list.</param>
    ''' <param name="totalItems">The total number items to be processed.</param>
    ''' <param name="editorIndex">The index of the currently processed editor.</param>
    ''' <param name="editorCount">The total number of editors to be processed.</param>
    ''' <param name="editorTitle">The title of the currently processed editor.</param>
    Private Sub ReportSaveProgress(listener As ICacheProgress,
                                   index As Integer,
                                   totalItems As Integer,
                                   editorIndex As Integer,
                                   editorCount As Integer,
                                   editorTitle As String)

        If listener IsNot Nothing AndAlso Not listener.Worker.CancellationPending Then

            ' Item progress fills 10 to 90 percent. The / operator divides in floating point,
            ' the result is scaled by 80, and 10 is added. Example: item 3 of 12 gives 20,
            ' reported as 30, and the last item reports 90. totalItems is never 0 here,
            ' because this is only called from inside the save loop.
            Dim percComplete As Double = ((index / totalItems) * 80)

            Dim saveProgress As String = String.Empty

            ' A single item gets no "x of y" line.
            If totalItems > 1 Then

                If String.IsNullOrEmpty(editorTitle) Then

                    saveProgress = String.Format("Saving: {0} of {1}", editorIndex, editorCount)

                Else

                    saveProgress = String.Format("Saving: {0} of {1} ({2})", editorIndex, editorCount, editorTitle)

                End If

            End If

            Dim mainMessage As String = "Saving all unsaved changes..."

            If Not String.IsNullOrEmpty(editorTitle) Then

                mainMessage = String.Format("Saving {0}", editorTitle)

            End If

            listener.Worker.ReportProgress(CInt(10 + percComplete), New String() {mainMessage, saveProgress})

        End If

    End Sub

    ''' <summary>
    ''' Perform some housekeeping on items thta have been saved
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CleanUpSaveQueue()

        'How can this happen??
        ' 29-04-09 The condition was here before I started fiddling
        ' with the clean up mechanics.
        If Not m_ProcessedItems.Any Then Exit Sub

        'Lets look at the processed queue to perform certain cleanup operations..
        Dim processedEntityKeys As List(Of Integer) = (From savedItems In m_ProcessedItems
                                                       Where TypeOf savedItems.Item Is Entity
                                                       Let ent As Entity = savedItems.Item
                                                       Where ent.HasScheduleLinks
                                                       Select ent.EntityKey).ToList

        'Then sort the processed queue for processing...
        Dim clean As List(Of SaveListItem) = m_ProcessedItems.OrderBy(Function(f) processedEntityKeys.Contains(f.Item.EntityKey)).
            ThenBy(Function(f) TypeOf f.Item Is SystemEntity).
            ThenBy(Function(f) TypeOf f.Item Is Entity).
            ThenByDescending(Function(f) f.Action).ToList

        'go through and clean up
        For Each item As SaveListItem In clean

            ' clean visits items in this order, since False sorts before True. Items not tied
            ' to an entity with schedule links come before those that are. Next,
            ' non-SystemEntity items come before SystemEntity ones, and non-Entity items
            ' before Entity ones. Within each group, items run by Action descending.
            Dim obj As QUAVOVEXSpecObject = item.Item

            ' A created object marked persisted stays in the cache on a later DiscardAll or
            ' Discard(editorId), because those remove only unpersisted objects.
            If item.Action = ActionTypes.Create Then
                'Do we really need this flag... 
                obj.IsPersisted = True
            End If

            'Regardless..
            m_objSaveList.Remove(item)

            ' Provisional objects leave the cache instead of being cleaned.
            If Not obj.IsProvisional Then
                'Clean the object..
                obj.Clean()
            Else
                'Remove the provisional object from the cache
                m_objSpec.CacheAccessor.Remove(obj.EntityType, obj.EntityKey)
            End If
            'Staggered handling of specific models that require a clean on the view model, that associated from within.
            If TypeOf obj Is DrawingAndDocument Then
                m_objSpec.DrawingsAndDocumentsViewModel().Clean()
            ElseIf TypeOf obj Is Space Then
                m_objSpec.SpacesViewModel().Clean()
            End If

        Next

        'Clean the cache
        m_objSpec.OutlineSpecViewModel.SetNotDirty()

        'Time is of the essence
        StopReminder()

    End Sub

    '''<summary>
    '''Cleans up any binary data that may need to be cleared down under certain circumstances
    '''</summary>
    Private Sub CleanUpBinaryFile(ByVal saveListItems As List(Of SaveListItem), Optional ByVal isDiscarding As Boolean = True)

        'Get a list of created entities...
        Dim createdEnts As List(Of Guid) = (From savedItems In saveListItems
                                            Where TypeOf savedItems.Item Is Entity
                                            Select DirectCast(savedItems.Item, Entity).EntityID).ToList

        ' Ids are taken from Entity items of every action, not only creates. Keyword links
        ' contribute their child entity id.
        Dim createdKeywords As List(Of Guid) = (From savedItems In saveListItems
                                                Where TypeOf savedItems.Item Is KeywordLinkInfo
                                                Select DirectCast(savedItems.Item, KeywordLinkInfo).ChildEntityID).ToList

        ' Union drops duplicate ids. Action items are confirmed even when this list is empty.
        Dim actionItemsToConfirm As List(Of Guid) = createdEnts.Union(createdKeywords).ToList

        'Confirm any create item - This value will be stored in the items property for
        ' Drawing and Documents that get persisted while in a save pending state.
        m_objSpec.MultiplayerManager.CleanUpActionItems(actionItemsToConfirm)

        'This should be called when we are discarding edits and removing created entities, dads the editor ID's since it is used in multiplayer to update the model
        If isDiscarding Then

            'Then try and cancel any item checked out for creation that was discarded.. 
            Dim listOfRelatedRecordsToClean As List(Of ICheckoutItem) = (From x In saveListItems
                                                                        Where TypeOf x.Item Is Entity AndAlso x.Action = ActionTypes.Create
                                                                        Select DirectCast(x.Item, Entity)).
                                                                        Select(Function(x) m_objSpec.MultiplayerManager.CreateCheckoutItem(x.EntityID, String.Empty)).ToList()

            ' Runs only on discard: created entities that are thrown away have their checkouts
            ' released.
            m_objSpec.MultiplayerManager.DoCheckin(listOfRelatedRecordsToClean, False)

        End If

    End Sub

    ''' <summary>
    ''' Controls the clean up of any discared editors.
    ''' </summary>
    Private Sub CleanDiscardedEditors()
        ' A system entity's EntityID is used as an editor id here. A dirty system with no
        ' queued item for that id is marked clean, and the reminder then stops if the queue is
        ' empty.
        Dim sysOutlines = m_objSpec.CacheAccessor.ReadDirtyItems(Of SystemEntity)()
        Dim discarded = From systems As SystemEntity In sysOutlines
                        Where Not HasSaveItems(systems.EntityID)
        For Each objSystem In discarded
            objSystem.IsDirty = False
        Next
        StopReminder()
    End Sub

    '''<summary>
    '''Checks for any created entities that have been added to the save queue and that have been issued the same notation as a deleted item
    ''' under these circumstances the type of an entity needs to be cleaned up.
    '''</summary>
    Private Function CleanUpTypes(conn As IDbConnection,
                                  saveListItems As List(Of SaveListItem),
                                  Optional editorIds As List(Of Guid) = Nothing,
                                  Optional saveType As SaveListItemType = SaveListItemType.Editor) As Boolean

        'This flag determines if we've touched anything.
        Dim touched As Boolean = False

        ' We are only interested in entities that are being created. 
        ' If they exist then we need to do a quick survey of what exists in the cache 
        ' already.
        Dim createdEntities As List(Of Entity) = (From savedItems In saveListItems
                                                  Where savedItems.Action = ActionTypes.Create AndAlso
                                                        savedItems.Item.EntityType Is GetType(Entity)
                                                  Select DirectCast(savedItems.Item, Entity)).ToList

        'For all discarded items.. clean up any type issues where we are reusing the notation of a deleted item.
        QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.Create("CleanUpTypes-CreatedEnts", String.Empty)

        ' Only Create items whose EntityType is exactly Entity are considered, not subclasses,
        ' and Preliminary entities are skipped.
        For Each ent As Entity In
                From ent_ As Entity In createdEntities Where ent_.Type <> Entity.enumEntityType.Preliminary

            ' The lookup runs on the save connection before any item is written, so it sees
            ' stored state without this save's changes. If the only id found is the created
            ' entity's own, its suffix is reset. An empty result changes nothing.
            Dim entityIds As List(Of Guid) = Entity.GetEntityIdsByNotation(m_objSpec, ent.Notation, conn)

            'If there are number of entities with the given notation, make them visible.
            If entityIds.Except(New Guid() {ent.EntityID}.ToList).Count >= 1 Then

                ' Each other entity that shares the notation and is found or primed gets a
                ' visible suffix. The created entity gets one only if at least one other did.
                ' Example: created X and stored Y share a notation, so Y and then X show
                ' suffixes.
                Dim visibilitySet As Boolean = False

                For Each entityId In entityIds.Except(New Guid() {ent.EntityID}.ToList)
                    Dim entToChange As Entity = Entity.GetEntityByID(m_objSpec, entityId)

                    QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.Create("PrimeEntityForTypeCleanUp", String.Empty)

                    'This is unlikely, but here as a safeguard.
                    If entToChange Is Nothing Then
                        entToChange = m_objSpec.CacheAccessor.PrimeEntityForTypeCleanUp(conn, entityId)
                    End If

                    QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.End("PrimeEntityForTypeCleanUp", String.Empty)

                    If Not entToChange Is Nothing Then
                        QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.Create(String.Format("MakeSuffixVisible-{0}", entToChange.Title), String.Empty)
                        Entity.MakeSuffixVisible(entToChange, saveType, editorIds, False)
                        QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.End(String.Format("MakeSuffixVisible-{0}", entToChange.Title), String.Empty)
                        touched = True
                        visibilitySet = True
                    End If
                Next

                'The reason this is here, instead of just inside the loop, is due to the fact that
                ' there is an unknown amount of entities having been deleted, so if the amount
                ' of entities in cache is the same as it was in the database we haven't touched
                ' anything.
                If visibilitySet Then
                    Entity.MakeSuffixVisible(ent, saveType, editorIds, False)
                    touched = True
                End If
            ElseIf entityIds.Count = 1 Then
                'Else there is only 1 entity with this name, so safe to remove its suffix.
                ent.ResetSuffix(editorIds, saveType)
                touched = True
            End If
        Next

        QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.End("CleanUpTypes-CreatedEnts", String.Empty)

        ' Delete and SoftDelete items, again only where the EntityType is exactly Entity.
        Dim deletedEntities As List(Of Entity) = (From savedItems In saveListItems
                                  Where (savedItems.Action = ActionTypes.Delete Or savedItems.Action = ActionTypes.SoftDelete) AndAlso
                                        savedItems.Item.EntityType Is GetType(Entity)
                                  Select DirectCast(savedItems.Item, Entity)).ToList

        'For all discarded items.. clean up any type issues where we are reusing the notation of a deleted item.
        QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.Create("CleanUpTypes-DeletedEnts", String.Empty)

        For Each ent As Entity In
            From ent_ As Entity In deletedEntities Where ent_.Type <> Entity.enumEntityType.Preliminary

            Dim entityIds As List(Of Guid) = Entity.GetEntityIdsByNotation(m_objSpec, ent.Notation, conn)

            'If there is only 1 entity with this name then remove its suffix.
            If entityIds.Except(New Guid() {ent.EntityID}.ToList).Count = 1 Then

                ' A suffix is reset only when exactly one other entity keeps the notation.
                ' Example: with A deleted and only B remaining, B's suffix is reset; with B
                ' and C remaining, both keep theirs.
                For Each entityId In entityIds.Except(New Guid() {ent.EntityID}.ToList)

                    Dim entToChange As Entity = Entity.GetEntityByID(m_objSpec, entityId)
                    If entToChange Is Nothing Then
                        entToChange = m_objSpec.CacheAccessor.PrimeEntityForTypeCleanUp(conn, entityId)
                    End If

                    If Not entToChange Is Nothing Then
                        entToChange.ResetSuffix(editorIds, saveType)
                        touched = True
                    End If

                Next

            End If

        Next

        QUAVOVEXSpecificationUtil.Benchmarker.BenchMark.End("CleanUpTypes-DeletedEnts", String.Empty)

        Return touched

    End Function

    ''' <summary>
    ''' Scans a set of unsaved SaveListItems (which may be all unsaved SaveListItems ever) and 
    ''' looks for entities, keywords and links that are identified as being in and being out of
    ''' the spec. Adds items to the the SaveListItems that need to be deleted if an entity has only
    ''' relationships with other out of spec items. Returns False if there are no changes made to the list
    ''' </summary>
    ''' <param name="saveListItems">The list of items to save</param>
    ''' <param name="editorIds">The ids of editors being saved</param>
    ''' <returns>True if the saveListItems is extended to include items to be removed from the spec and False otherwise</returns>
    Private Function AppendEntitiesToRemove(saveListItems As List(Of SaveListItem), Optional editorIds As List(Of System.Guid) = Nothing) As Boolean
        ' Returns True as soon as one removal is started, whether or not the removal queued
        ' anything.
        Dim entitiesFromListAppenedWithInformationAnalysisDataUpToCAWSLevel As Boolean = False

        'Grab the entities from our extract collection that have change of state for removal
        Dim entityIds As List(Of Guid) = (From savedItems In saveListItems
                                          Where TypeOf savedItems.Item Is KeywordLinkInfo AndAlso
                                          (savedItems.Action = ActionTypes.SoftDelete OrElse
                                          savedItems.Action = ActionTypes.Delete)
                                          Let keywordLink As KeywordLinkInfo = savedItems.Item
                                          Where keywordLink.ChildEntity.Type <> Entity.enumEntityType.SystemOutline
                                          Select keywordLink.ChildEntityID).Distinct.ToList
        'Now for items that may have to be removed as the result of non-keyword link changes e.g. CAWS change 
        'or now makes sense with the introduction of multiplayer to Spec Writer functionality.
        Dim orphanEntityList As List(Of Guid) = m_objSpec.CheckForOrphanEntities()
        ' Orphans are added on every call, even when no keyword link was deleted, and they may
        ' repeat ids already in the list.
        If orphanEntityList.Count > 0 Then
            entityIds.AddRange(orphanEntityList)
        End If

        Dim actionItems As List(Of Tuple(Of Guid, Guid)) = Nothing

        'Check all entities down the chain for checkout status before being caommitted to remove
        If (entityIds.Count > 0) Then

            ' Each tuple pairs an entity id (Item1) with an id that is compared against the
            ' editor ids in this save (Item2).
            actionItems = m_objSpec.MultiplayerManager.ConfirmActionItems(entityIds)

            For Each relatedEntityRecord In entityIds

                Dim relatedEntityId As Guid = relatedEntityRecord
                'Check that entities deleting do not have any outstanding lists that are ABOVE/BELOW their level
                ' e.g. if we are deleting at Level Section, Check Level Clause, Check Level SubClause... below this... before saving

                'Grab all possible entity Ids as in editors currrently being saved
                Dim currentSaveEntityRecords = saveListItems.SelectMany(Function(f) f.EditorIDs).Distinct.ToList

                ' An entity is skipped when one of its action items names an editor outside
                ' this save.
                Dim actionResults As List(Of Tuple(Of Guid, Guid)) = actionItems.Where(Function(result) result.Item1 = relatedEntityId AndAlso Not currentSaveEntityRecords.Contains(result.Item2)).ToList

                'any return item other than the main entity we are checking for means something unforeseen
                ' at another level seems to be locked for deletion.... so skip this entity
                If actionResults.Count > 0 Then Continue For

                'Actually begin to remove this entity out of the spec...
                Dim entireEntityParentLinkCollectionForEntity As List(Of EntityParentSystemLinkInfo) = m_objSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo).Where(Function(eli) eli.EntityID = relatedEntityId AndAlso Not eli.IsExcluded).ToList()

                ' An entity still linked to a parent system that isn't excluded stays in the
                ' spec.
                If entireEntityParentLinkCollectionForEntity.Count > 0 Then Continue For 'go to the next one.. too easy unlink this one..

                Dim relatedEntity As Entity = Entity.GetEntityByID(m_objSpec, relatedEntityId)
                If relatedEntity IsNot Nothing Then
                    entitiesFromListAppenedWithInformationAnalysisDataUpToCAWSLevel = True
                    relatedEntity.RemoveEntitySpidered(editorIds, False, actionItems, Nothing, 0, 0D, Nothing)
                End If

            Next
        End If

        Return entitiesFromListAppenedWithInformationAnalysisDataUpToCAWSLevel

    End Function

#Region "  Discard  "

    '''<summary>
    '''Removes unsaved changes associated with an editor
    '''</summary>
    Public Sub Discard(editorId As Guid)
        ' Errors are logged and swallowed, so the caller can't tell a failed discard from a
        ' completed one.
        Try
            'Discard all save queue items for the given editor
            If Not m_objSaveList Is Nothing Then

                'Get a list of save information related to the given editor
                Dim saveableItems As List(Of SaveListItem) =
                         m_objSaveList.Where(Function(x) x.EditorIDs.Contains(editorId)).ToList

                'Remove the editor id from the item so that it will be removed.
                For Each item As SaveListItem In saveableItems
                    ' Items queued with no editor ids, through the three-argument
                    ' AddToSaveList, also have none after this loop. Any editor discard
                    ' therefore drops them too. Their objects leave the cache only if
                    ' unpersisted.
                    item.EditorIDs.Remove(editorId)
                Next

                'Get all object related to the save list
                Dim objectsToRemove As List(Of QUAVOVEXSpecObject) =
                    m_objSaveList.Where(Function(x) x.EditorIDs.Count = 0 AndAlso
                                        Not x.Item.IsPersisted).Select(Function(saveListItem) saveListItem.Item).ToList

                'Remove the object from the cache
                m_objSpec.CacheAccessor.RemoveMany(objectsToRemove)

                'Remove save list references 
                m_objSaveList.RemoveAll(Function(x) x.EditorIDs.Count = 0)

                'Remove Binary File References - Items are being discarded.. remove bin references.
                CleanUpBinaryFile(saveableItems)


                'Clean any dirty system flags for systems that no longer have dirty items in the queue.
                CleanDiscardedEditors()

                'If the specification is null then there is no need to join and wait
                If m_objSpec IsNot Nothing AndAlso m_objSpec.JobDetails IsNot Nothing Then
                    m_objSpec.JobDetails.Clean()
                End If

                'Notify the spec is not dirty
                m_objSpec.OutlineSpecViewModel.SetNotDirty()

                Dim ht As New Hashtable
                ht.Add("EditorId", editorId)
                If Not m_objSpec Is Nothing Then
                    ht.Add("Specification", m_objSpec)
                End If
                'Pass a copy of all dirty items in the save list to listeners
                NotificationCentre.DefaultCentre.PostNotification("SystemEditor.Discard", m_objSaveList, ht)


            End If
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, String.Format("Error discarding editor: {0}", ex.ToString))
        End Try
    End Sub

    '''<summary>
    '''Discards all associations with a given save list ite,
    '''</summary>
    Public Sub Discard(editorId As Guid, key As Integer)
        'Discard a specific save list item
        If Not m_objSaveList Is Nothing Then
            ' Only this editor's claim on the key is removed, so items shared with other
            ' editors stay queued. Nothing is removed from the cache here.
            Dim saveableItems As List(Of SaveListItem) =
                m_objSaveList.Where(Function(x) x.Item.EntityKey = key).ToList
            For Each entry In saveableItems
                entry.EditorIDs.Remove(editorId)
            Next
            'Remove save list items that no longer belong to any editor..
            m_objSaveList.RemoveAll(Function(x) x.EditorIDs.Count = 0)

            'Work out if any of the list items can be cleaned.
            Dim foundSaveables As Boolean = saveableItems.Where(Function(sli) TypeOf sli.Item Is Entity).Any
            ' Binary and system cleanup run only when at least one matched item holds an
            ' Entity.
            If foundSaveables Then
                CleanUpBinaryFile(saveableItems)
                'Clean any dirty system flags for systems that no longer have dirty items in the queue.
                CleanDiscardedEditors()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Discards a specific save list item.
    ''' </summary>
    ''' <param name="key">The key of the objecy to discard</param>
    Public Sub Discard(key As Integer)
        If Not m_objSaveList Is Nothing Then
            ' Removes every item with the key, whatever editors own it, and leaves the cache
            ' untouched.
            Dim saveableItems As List(Of SaveListItem) = m_objSaveList.Where(Function(sli) sli.Item.EntityKey = key).ToList
            'Discard a specific save list item
            For Each entry In saveableItems
                m_objSaveList.Remove(entry)
            Next
            CleanUpBinaryFile(saveableItems)
            'Clean any dirty system flags for systems that no longer have dirty items in the queue.
            CleanDiscardedEditors()
        End If
    End Sub

    ''' <summary>
    ''' Discards the declared items that relate to the specified editor in this transaction.
    ''' </summary>
    ''' <param name="editorId">The editor id of the intended editor.</param>
    ''' <param name="keys">The keys of the items marked for discard.</param>
    Public Sub DiscardMany(editorId As Guid, keys As List(Of Integer))
        If Not m_objSaveList Is Nothing Then
            ' Works like Discard(editorId, key) for several keys, except that binary and
            ' system cleanup always run.
            Dim saveableItems As List(Of SaveListItem) =
                m_objSaveList.Where(Function(sli) keys.Contains(sli.Item.EntityKey)).ToList
            For Each entry In saveableItems
                entry.EditorIDs.Remove(editorId)
            Next
            m_objSaveList.RemoveAll(Function(x) x.EditorIDs.Count = 0)
            CleanUpBinaryFile(saveableItems)
            'Clean any dirty system flags for systems that no longer have dirty items in the queue.
            CleanDiscardedEditors()
        End If
    End Sub

    ''' <summary>
    ''' Discards the specified items. Discarding will remove all references.
    ''' </summary>
    ''' <param name="keys">The ids of the items to discard</param>
    Public Sub DiscardMany(keys As List(Of Integer))
        If Not m_objSaveList Is Nothing Then
            Dim saveableItems As List(Of SaveListItem) =
                m_objSaveList.Where(Function(sli) keys.Contains(sli.Item.EntityKey)).ToList
            For Each entry In saveableItems
                m_objSaveList.Remove(entry)
            Next
            CleanUpBinaryFile(saveableItems)
            'Clean any dirty system flags for systems that no longer have dirty items in the queue.
            CleanDiscardedEditors()
        End If
    End Sub

    '''<summary>
    '''Dis cards everything in the save list and unloads items from cache
    '''</summary>
    Public Sub DiscardAll()
        ' CleanUpBinaryFile reads the save list, so it must run before the Clear. Persisted
        ' objects stay in the cache.
        Try

            'Remove the objects...
            Dim objectsToRemove As List(Of QUAVOVEXSpecObject) =
                m_objSaveList.Where(Function(sli) Not sli.Item.IsPersisted).Select(Function(sli) sli.Item).ToList

            'Unload all objects in the save queue..
            m_objSpec.CacheAccessor.RemoveMany(objectsToRemove)

            'Remove the binary data
            CleanUpBinaryFile(m_objSaveList)

            'Wipe the save list
            m_objSaveList.Clear()

            'Clean any dirty system flags for systems that no longer have dirty items in the queue.
            CleanDiscardedEditors()

            'If the specification is null then there is no need to join and wait
            If m_objSpec IsNot Nothing AndAlso m_objSpec.JobDetails IsNot Nothing Then
                m_objSpec.JobDetails.Clean()
            End If

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, String.Format("Error discarding all from save list: {0}", ex.ToString))
        End Try
    End Sub

#End Region

#Region " Multi-Editor mechanisms"

    ''' <summary>
    ''' Loops through the current save list items and checks to see if any include the given editor id and then
    ''' adds the new editor id to their ids
    ''' </summary>
    ''' <param name="existingEditorId">The id to search for</param>
    ''' <param name="newEditorId">The id to add to items that include existingEditorId</param>
    Public Sub AddEditorIdToExistingSaveListItems(existingEditorId As Guid, newEditorId As Guid)
        ' Only items already carrying existingEditorId get the new id, and an id already
        ' present is never added twice.
        Dim itemsToAddToEditorList As List(Of SaveListItem) = m_objSaveList.Where(Function(items) items.EditorIDs.Contains(existingEditorId)).Select(Function(items) items).ToList()
        AddEditorIdToExistingSaveListItems(itemsToAddToEditorList, newEditorId)
    End Sub

    ''' <summary>
    ''' Encompassing routine that ensures the provided newEditorIDs are added the save list items.
    ''' </summary>
    ''' <param name="existingEditorId">The id we are replacing/adding to.</param>
    ''' <param name="newEditorIds"></param>
    Public Sub AddEditorIdToExistingSaveListItems(existingEditorId As Guid, newEditorIds As List(Of Guid))
        Dim itemsToAddToEditorList As List(Of SaveListItem) = m_objSaveList.Where(Function(items) items.EditorIDs.Contains(existingEditorId)).Select(Function(items) items).ToList()
        AddEditorIdToExistingSaveListItems(itemsToAddToEditorList, newEditorIds)
    End Sub

    ''' <summary>
    ''' Loops through the current save list items and checks to see if any include the given editor id and then
    ''' adds the new editor id to their ids
    ''' </summary>
    ''' <param name="key">The id to search for</param>
    ''' <param name="newEditorId">The id to add to items that include existingEditorId</param>
    Public Sub AddEditorIdToExistingSaveListItems(key As Integer, newEditorId As Guid)
        Dim itemsToAddToEditorList As List(Of SaveListItem) = m_objSaveList.Where(Function(items) items.Item.EntityKey = key).Select(Function(items) items).ToList()
        AddEditorIdToExistingSaveListItems(itemsToAddToEditorList, newEditorId)
    End Sub

    ''' <summary>
    ''' Encompassing routine that ensures the provided newEditorIDs are added to the save list items with
    ''' the provided key.
    ''' </summary>
    ''' <param name="key">The entities key.</param>
    ''' <param name="newEditorIds">The id/s we are replacing/adding to.</param>
    Public Sub AddEditorIdToExistingSaveListItems(key As Integer, newEditorIds As List(Of Guid))
        Dim itemsToAddToEditorList As List(Of SaveListItem) = m_objSaveList.Where(Function(items) items.Item.EntityKey = key).Select(Function(items) items).ToList()
        AddEditorIdToExistingSaveListItems(itemsToAddToEditorList, newEditorIds)
    End Sub

    Private Sub AddEditorIdToExistingSaveListItems(saveListItems As IEnumerable(Of SaveListItem), newEditorId As Guid)
        For Each items As SaveListItem In saveListItems
            If Not items.EditorIDs.Contains(newEditorId) Then
                items.EditorIDs.Add(newEditorId)
            End If
        Next
    End Sub

    Private Sub AddEditorIdToExistingSaveListItems(saveListItems As IEnumerable(Of SaveListItem), newEditorIds As List(Of Guid))
        For Each items As SaveListItem In saveListItems
            For Each id As Guid In newEditorIds
                If Not items.EditorIDs.Contains(id) Then
                    items.EditorIDs.Add(id)
                End If
            Next
        Next
    End Sub

#End Region

#Region "Obsolete"

    <Obsolete("Do we use this anymore?")>
    Private Function RemoveFromSaveList(ByVal key As Integer) As Boolean
        'Locate the item to be discarded
        Dim p As SaveListItem =
            m_objSaveList.FirstOrDefault(Function(s) s.Item.EntityKey = key)
        'if found
        If Not p Is Nothing Then
            'Remove it from the save list
            m_objSaveList.Remove(p)
            Return True
        End If
        'tell the user if we were successful..
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Gets a Transaction ID, which if called on its own is an atomic transaction.
    ''' If calling PrepareForTransaction, a new ID is not created for following calls
    ''' until DoneTransaction is called.
    ''' </summary>
    ''' <returns>A Transaction ID</returns>
    Public Shared Function GetNextTransactionId() As UInteger
        ' While _isInTransaction is set, every call returns the same id, grouping the items
        ' queued in that span. Otherwise each call gets a fresh id.
        If Not _isInTransaction Then
            _currentTransactionId += 1
        End If
        Return _currentTransactionId
    End Function

    ''' <summary>
    ''' Determines if the reminder to the user of unsaved changes is switched off or on.
    ''' </summary>
    Private Sub StopReminder()

        ' The reminder is only switched off once the whole queue is empty. Saving one editor
        ' while others still have pending items leaves it on.
        If m_objSpec.SaveReminderManager IsNot Nothing AndAlso Not HasSaveItems() Then

            m_objSpec.SaveReminderManager.AllChangesSaved(m_objSpec)

        End If

    End Sub

    ''' <summary>
    ''' Determines if the reminder to the user of unsaved changes is switched on or off.
    ''' </summary>
    Private Sub StartReminder()

        If m_objSpec.SaveReminderManager IsNot Nothing AndAlso HasSaveItems() Then

            m_objSpec.SaveReminderManager.ChangesMade(m_objSpec)

        End If

    End Sub

#End Region

End Class
