''' <summary>
''' Collapses the queued actions for one entity key. The newest item for the key picks the rule, and
''' the oldest decides which items are dropped.
''' </summary>
Public Module SaveListMinimizer

    Private _saveList As List(Of DorvaBex.SaveListItem)



    Public Sub Minimize(ByRef saveList As List(Of DorvaBex.SaveListItem), ByVal entityKey As Integer)
        _saveList = saveList

        ' The query keeps list order, so First is the oldest queued action for the key and Last
        ' the newest.
        Dim listSaveListItemsOfKeyOrdered As List(Of DorvaBex.SaveListItem) = (From sli As DorvaBex.SaveListItem
                                                                                    In _saveList
                                                                                    Where sli.Item.EntityKey = entityKey
                                                                                    Select sli).ToList()

        ' A single item has nothing to merge with.
        If listSaveListItemsOfKeyOrdered.Count > 1 Then
            Dim SaveListItemsToDelete As List(Of DorvaBex.SaveListItem)
            Dim nextAction As SaveListManager.ActionTypes = listSaveListItemsOfKeyOrdered.Last.Action

            Select Case nextAction
                Case SaveListManager.ActionTypes.Create
                    SaveListItemsToDelete = MinimizeCreateAction(listSaveListItemsOfKeyOrdered)
                Case SaveListManager.ActionTypes.Update
                    SaveListItemsToDelete = MinimzeUpdateAction(listSaveListItemsOfKeyOrdered)
                Case SaveListManager.ActionTypes.SoftDelete
                    SaveListItemsToDelete = MinimizeSoftDeleteAction(listSaveListItemsOfKeyOrdered)
                Case SaveListManager.ActionTypes.HardDelete
                    SaveListItemsToDelete = MinimizeHardDeleteAction(listSaveListItemsOfKeyOrdered)
                Case Else
                    ' Any action other than the four handled ones throws.
                    Throw New NullReferenceException("SaveListMinimizer.Minimize - Cant accept an action type of Nothing")
            End Select

            ' Items are removed from the caller's list in place; the list object itself is not
            ' replaced.
            For Each sli As DorvaBex.SaveListItem In SaveListItemsToDelete
                saveList.Remove(sli)
            Next

        End If


    End Sub

    ''' <summary>
    ''' fx: C->U->U... == C or C->U->S->C->U...
    ''' </summary>
    ''' <param name="existingSaveListItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MinimizeCreateAction(ByVal existingSaveListItems As List(Of DorvaBex.SaveListItem)) As List(Of DorvaBex.SaveListItem)
        Dim saveListItemsToDelete As New List(Of DorvaBex.SaveListItem)
        ' A new Create must follow a delete. Example: a queue of S then C loses both items, so
        ' nothing is saved for the key.
        Select Case existingSaveListItems.First.Action
            Case SaveListManager.ActionTypes.SoftDelete
                'If the object is going to be deleted then go ahead and delete the pending create actions
                saveListItemsToDelete.AddRange(existingSaveListItems)
            Case SaveListManager.ActionTypes.HardDelete
                ' H ... C: every item is dropped and the first Create's object is flagged as
                ' persisted. The newest item is a Create, so FirstOrDefault always finds one.
                saveListItemsToDelete.AddRange(existingSaveListItems)
                Dim firstCreateSaveListItem As SaveListItem
                firstCreateSaveListItem = (From sli As DorvaBex.SaveListItem
                    In existingSaveListItems
                    Where sli.Action = SaveListManager.ActionTypes.Create).FirstOrDefault()
                'while the Create is promoted into the save file, the object is not explicitlly stored in the file as                    
                firstCreateSaveListItem.Item.IsPersisted = True
            Case Else
                Throw New Exception("SaveListMinimizer.MinimizeCreateAction - Invalid save list sequence")
        End Select
        Return saveListItemsToDelete
    End Function

    Private Function MinimzeUpdateAction(ByVal existingSaveListItems As List(Of DorvaBex.SaveListItem)) As List(Of DorvaBex.SaveListItem)
        Dim saveListItemsToDelete As New List(Of DorvaBex.SaveListItem)

        Select Case existingSaveListItems.First.Action
            ' C, U, U: the Updates are dropped and only the Create stays, so three items become
            ' one.
            Case SaveListManager.ActionTypes.Create
                'maybe we can pull all the update changes into the create save item
                saveListItemsToDelete.AddRange( _
                    From sli In existingSaveListItems _
                    Where sli.Action = SaveListManager.ActionTypes.Update)

            ' Only the first Update is removed per call. U1, U2, U3 leaves U2, U3; called after
            ' every enqueue, this keeps a single Update.
            Case SaveListManager.ActionTypes.Update
                'bring all the changes into the first Update SaveListItem.
                saveListItemsToDelete.Add( _
                    (From sli As DorvaBex.SaveListItem _
                    In existingSaveListItems _
                    Where sli.Action = SaveListManager.ActionTypes.Update).FirstOrDefault)

            ' S, U: the only Update is the incoming one, so it is removed and the soft delete
            ' stays queued.
            Case SaveListManager.ActionTypes.SoftDelete
                'bring all the changes into the soft delete SaveListItem.   
                saveListItemsToDelete.Add( _
                    (From sli As DorvaBex.SaveListItem _
                    In existingSaveListItems _
                    Where sli.Action = SaveListManager.ActionTypes.Update).FirstOrDefault)
            Case Else
                Throw New Exception("SaveListMinimizer.MinimzeUpdateAction - Invalid save list sequence")
        End Select
        Return saveListItemsToDelete
    End Function

    ''' <summary>
    ''' fx: S->C...
    ''' </summary>
    ''' <param name="existingSaveListItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MinimizeSoftDeleteAction(ByVal existingSaveListItems As List(Of DorvaBex.SaveListItem)) As List(Of DorvaBex.SaveListItem)
        Dim saveListItemsToDelete As New List(Of DorvaBex.SaveListItem)

        Select Case existingSaveListItems.First.Action
            ' C, ..., S: everything including the Create is removed, so an object created and
            ' soft-deleted before saving is never written.
            Case SaveListManager.ActionTypes.Create
                'Delete the Soft Delete save items and its preceding create save item
                saveListItemsToDelete.AddRange(existingSaveListItems)
            ' U, ..., S: only the Updates go, leaving the SoftDelete.
            Case SaveListManager.ActionTypes.Update
                'delete the Update save items because the SoftDelete will supercede it when saved
                saveListItemsToDelete.AddRange( _
                   From sli As DorvaBex.SaveListItem _
                   In existingSaveListItems _
                   Where sli.Action = SaveListManager.ActionTypes.Update)
            ' A SoftDelete following a SoftDelete or HardDelete is rejected.
            Case Else
                Throw New Exception("SaveListMinimizer.MinimizeSoftDeleteAction - Invalid save list sequence")
        End Select
        Return saveListItemsToDelete
    End Function

    ''' <summary>
    ''' fx: H->C...
    ''' </summary>
    ''' <param name="existingSaveListItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MinimizeHardDeleteAction(ByVal existingSaveListItems As List(Of DorvaBex.SaveListItem)) As List(Of DorvaBex.SaveListItem)
        Dim saveListItemsToDelete As New List(Of DorvaBex.SaveListItem)

        Select Case existingSaveListItems.First.Action
            ' C, ..., H: every item goes, so the object is never written to the file.
            Case SaveListManager.ActionTypes.Create
                'Delete both the Hard Delete and the create save list item so the object isn't stored to the file
                saveListItemsToDelete.AddRange(existingSaveListItems)
            ' U, H: only the first Update is removed; any later Updates stay.
            Case SaveListManager.ActionTypes.Update
                'delete the Update and then soft delete the object because the hard delete will supercede it
                saveListItemsToDelete.Add( _
                  (From sli As DorvaBex.SaveListItem _
                   In existingSaveListItems _
                   Where sli.Action = SaveListManager.ActionTypes.Update).FirstOrDefault)
            ' S, H: the soft delete is removed and the hard delete stays.
            Case SaveListManager.ActionTypes.SoftDelete
                'delete the soft delete when performing the hard delete
                saveListItemsToDelete.Add( _
                    (From sli As DorvaBex.SaveListItem _
                    In existingSaveListItems _
                    Where sli.Action = SaveListManager.ActionTypes.SoftDelete).FirstOrDefault)
            Case Else
                Throw New Exception("SaveListMinimizer.MinimizeHardDeleteAction - Invalid save list sequence")
        End Select


        Return saveListItemsToDelete
    End Function

End Module
