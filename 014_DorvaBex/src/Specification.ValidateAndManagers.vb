Imports QUAVOVEXMultiplayerManager
Imports DorvaBex.Factories

''' <summary>
''' Represents an QUAVOVEX specification. Empty Specification when created.
''' </summary>
Partial Public Class Specification
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable

#Region "Variables"

    ''' <summary>
    ''' Event to listen to specific items being primed in the cache (ie; KWs/Clauses/Tables etc)
    ''' </summary>
    ''' <remarks>This event really shouldn't be here because it is specific to the implementation of the
    ''' cache.  There is no particular reason for the spec to be the entry point for cache priming.
    ''' In a refactoring session this can easily go</remarks>
    Public Event PrimeCacheWithItems As PrimeCacheWithItemsEventHandler

#End Region
#Region "Properties"

    ''' <summary>
    ''' Returns pending validation info for the added prelim clauses when navigating to a new contract for each pending added prelim clause
    ''' </summary>
    ''' <param name="intContractNumber">The current users contract number whose updated added prelim clauses should returned</param>
    ''' <returns>List of updated added prelim clauses for the users contract.</returns>
    ''' <remarks></remarks>
    Public Function GetAllPendingAddedPrelimClauseInfo(ByVal intContractNumber As Integer) As List(Of ValidateAddedClauseWrapper)

        Try

            Dim objIncompleteValidatePollingID As Guid = Me.GetIncompleteValidatePollingIDOrEmpty()

            ' Only actions of the newest polling are read, and only when that polling is
            ' incomplete. Completed actions within it are not filtered out.
            Dim lstAllValidateActions() As ValidateAction = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(va) va.ValidatePollingID = objIncompleteValidatePollingID).ToArray
            Dim lstAddedClauseAdditionalInfoElements As New List(Of XElement)
            Dim objRelatedElement As XElement

            'Get all the validate actions additional info XMLs for the added prelim clauses
            For Each objValidateAct As ValidateAction In lstAllValidateActions

                If Not String.IsNullOrEmpty(objValidateAct.AdditionalInfo) Then

                    ' XElement.Parse throws on malformed XML, which aborts the whole method.
                    ' Actions with no AdditionalInfo are skipped instead.
                    objRelatedElement = XElement.Parse(objValidateAct.AdditionalInfo)

                    'Need to save the source type and the parent system or prelim's guid which
                    'helps us know where the added prelim clause was added.
                    objRelatedElement.Add(
                        New XElement("SourceType", objValidateAct.ValidateGuidanceLink.SourceType))
                    ' A missing parent ID is stored as an empty Guid, so every element built here
                    ' carries a parseable ParentSystemOrPrelimID.
                    objRelatedElement.Add(
                        New XElement("ParentSystemOrPrelimID", objValidateAct.ParentSystemOrPrelimID.GetValueOrDefault()))

                    lstAddedClauseAdditionalInfoElements.Add(objRelatedElement)

                End If

            Next


            'Get info regarding each added prelim clause that is pending validation checking
            Dim lstAddedPrelimClauseInfo As New List(Of ValidateAddedClauseWrapper)

            'Loop through all the pending validation clauses and get the relevant info to go back into the data store with.
            For Each objValidatedResultXElement As XElement In lstAddedClauseAdditionalInfoElements

                'Get notation, sourceID and title
                Dim objAddedClauseInfo As New ValidateAddedClauseWrapper()
                ' The VB Value helper returns the first matching element's value, or Nothing when
                ' the element is absent. Notation and Title can therefore be Nothing.
                objAddedClauseInfo.Notation = objValidatedResultXElement.Elements("Notation").Value()
                ' Guid.Parse throws if SourceID is missing or malformed. A single bad row aborts
                ' the whole call, so no partial list is returned.
                objAddedClauseInfo.SourceID = Guid.Parse(objValidatedResultXElement.Elements("SourceID").Value())
                objAddedClauseInfo.Title = objValidatedResultXElement.Elements("Title").Value()
                ' SourceType was appended as an element above, so it is always present here.
                objAddedClauseInfo.Source = CInt(objValidatedResultXElement.Elements("SourceType").Value())
                ' This parse cannot fail on a missing parent, because the ParentSystemOrPrelimID
                ' element was always appended above with GetValueOrDefault.
                objAddedClauseInfo.ParentSystemOrPrelimID = Guid.Parse(objValidatedResultXElement.Elements("ParentSystemOrPrelimID").Value())

                'Get the contract number for this added prelim clause
                Dim intAddedClauseContractNum As Integer = 0

                If objValidatedResultXElement.Elements("Contracts").FirstOrDefault() IsNot Nothing Then
                    For Each objContractNumberXElement As XElement In objValidatedResultXElement.Elements("Contracts").Elements("Contract")
                        ' Contract values that are not integers, or are negative, are dropped. A
                        ' clause whose values are all dropped counts as naming no contracts at
                        ' all.
                        If Integer.TryParse(objContractNumberXElement.Value, intAddedClauseContractNum) = True Then
                            If intAddedClauseContractNum >= 0 Then
                                objAddedClauseInfo.ContractNumbers.Add(CInt(objContractNumberXElement.Value))
                            End If
                        End If
                    Next
                End If

                'Prelim clause does not affect current user's doc, so don't add it in the AddedPrelimClauseInfo so that it doesn't get passed into the newly opened data store.
                If (intContractNumber > 0 And objAddedClauseInfo.ContractNumbers.Count > 0) AndAlso Not objAddedClauseInfo.ContractNumbers.Contains(intContractNumber) Then
                    ' A clause is skipped only when both a contract number above zero is given and
                    ' the clause names contracts. If the caller passes zero or less, or the clause
                    ' lists no contracts, it is kept for every user. For example, contract 3
                    ' against clause contracts {1, 2} is skipped, and contract 3 against {} is
                    ' kept.
                    Continue For
                End If

                'Add the added clause info
                lstAddedPrelimClauseInfo.Add(objAddedClauseInfo)

            Next

            Return lstAddedPrelimClauseInfo

        Catch ex As Exception
            ' Throw rethrows with the original stack trace intact, unlike Throw ex.
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Returns a list of guids of validated entities in an entity (or after removing a section break) that have
    ''' pending validate actions in the current validate polling
    ''' </summary>
    ''' <param name="objEntityID">The entity ID of the entity to return its validated entities that have pending validate actions for</param>
    ''' <param name="bIsRenumber">Out parameter specifying if any of the validated entities were marked to be renumbered/kept.</param>
    ''' <returns>A List of guids of all validated entties that have pending validate actions in the current polling in a specific entity</returns>
    ''' <remarks></remarks>
    Public Function GetAllSourceIDsInEntityWithOutstandingValidateActions(ByVal objEntityID As Guid, ByRef bIsRenumber As Boolean) As List(Of Guid)

        ' The polling here is the newest one, and only when it is incomplete, as returned by
        ' GetIncompleteValidatePollingIDOrEmpty; otherwise the empty Guid is used.
        Try

            'only get the most recent validate polling if it is incomplete
            Dim objValidatePollingID As Guid = Me.GetIncompleteValidatePollingIDOrEmpty()


            'need to select distinct here, since the Source ID of ValidateAction matches the primary item ID in the entity
            'ie. multiple validate action rows could be pointing to the one entity.
            Dim lstSourceIDs = (From vaValidateActionRows In Me.CacheAccessor.Read(Of ValidateAction)() Where vaValidateActionRows.ValidateGuidanceLink.SourceItemID = objEntityID AndAlso vaValidateActionRows.ValidatePollingID = objValidatePollingID AndAlso vaValidateActionRows.Complete = False Select vaValidateActionRows.EntityID).Distinct().ToList()

            'get whether any validate actions were marked to be renumbered/ updated.
            bIsRenumber = (From vaValidateActionRows In Me.CacheAccessor.Read(Of ValidateAction)() Where vaValidateActionRows.ValidateGuidanceLink.Action = ValidateGuidanceLink.enumActionType.Renumber AndAlso vaValidateActionRows.ValidateGuidanceLink.SourceItemID = objEntityID AndAlso vaValidateActionRows.ValidatePollingID = objValidatePollingID AndAlso vaValidateActionRows.Complete = False).Any()

            ' bIsRenumber is always assigned before this return. The list holds the distinct
            ' EntityID values of incomplete actions whose guidance link's SourceItemID is
            ' objEntityID.
            Return lstSourceIDs

        Catch ex As Exception
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Gets all the entity office master ids in the spec.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAllEntityOfficeMasterIDsInSpec() As List(Of Guid)

        Try

            'Get all the office master ids in the entities
            Dim lstOfficeMasterIDs = (From ent In Me.CacheAccessor.Read(Of Entity)() Where ent.OfficeMasterLink IsNot Nothing Select ent.OfficeMasterLink.OfficeMasterID).ToList

            ' Duplicates are kept: entities sharing an office master each add its ID, so callers
            ' needing unique IDs must apply Distinct.
            Return lstOfficeMasterIDs

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Gets the new XLM notation that the validated user entity should be renumbered with and also returns what validate action
    ''' renumbers the user entity to the new notation.
    ''' </summary>
    ''' <param name="objEntityID">The entity ID of the entity to find validate action for.</param>
    ''' <param name="objSourceEntityID">ByRef variable to return which source entity ID was validated from.</param>
    ''' <returns>The string notation that the validated user entity should be renumbered to.</returns>
    ''' <remarks></remarks>
    Public Function GetNewNotationForValidatedEntity(ByVal objEntityID As Guid, ByRef objSourceEntityID As Guid) As String

        Try

            'Only look in the incomplete validate polling
            Dim objValidatePollingID As Guid = Me.GetIncompleteValidatePollingIDOrEmpty()

            'Get the latest validateAction with the same entityID in the results. 
            Dim objValidateAction As ValidateAction = (From vaValidateActionRows In Me.CacheAccessor.Read(Of ValidateAction)() Where vaValidateActionRows.ValidateGuidanceLink.SourceItemID = objEntityID AndAlso vaValidateActionRows.ValidateGuidanceLink.Action = ValidateGuidanceLink.enumActionType.Renumber AndAlso vaValidateActionRows.ValidatePollingID = objValidatePollingID Order By vaValidateActionRows.DateSaved Descending).FirstOrDefault

            'The object won't have child entities that have been renumbered since it would have reloaded the entity from the data store
            '( through RefreshElementFromDocument() in the RenumberBlock()) for the block of entities that have been renumbered.

            Dim strNewNotation As String = String.Empty

            ' When no Renumber action exists, objSourceEntityID is left as the caller passed it
            ' and an empty string is returned. Unlike the lookup above, this query does not
            ' exclude completed actions.
            If objValidateAction IsNot Nothing Then

                'Get the the new notation for the validated entity from the validate action's additional info.
                If Not String.IsNullOrEmpty(objValidateAction.AdditionalInfo) Then
                    Dim objXElement As XElement = XElement.Parse(objValidateAction.AdditionalInfo)
                    ' If the Renumber element is absent, the VB Value helper yields Nothing, so
                    ' Nothing can be returned rather than an empty string.
                    strNewNotation = (objXElement.Elements("Renumber").Value)
                End If

                ' The query filters on SourceItemID = objEntityID, so this always hands back the
                ' same ID that was passed in.
                objSourceEntityID = objValidateAction.ValidateGuidanceLink.SourceItemID

            End If

            Return strNewNotation

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Gets the list of user entities in an spec by their full CAWS notation.
    ''' </summary>
    ''' <param name="strCawsNotation"></param>
    ''' <returns>Returns an ampty list if no user entities are found with the full CAWS notation.</returns>
    ''' <remarks></remarks>
    Public Function GetUserEntitiesByFullCAWSNumber(ByVal strCawsNotation As String) As List(Of Entity)

        Try

            Dim lstEntitiesByCawsNotation As List(Of Entity) = Me.GetEntitiesByCawsNotation(strCawsNotation)

            'Get entity only if its user entity.
            If Not lstEntitiesByCawsNotation Is Nothing Then
                ' Only entities of type User are returned. A Nothing result from the notation
                ' lookup becomes an empty list, so callers never receive Nothing.
                Return lstEntitiesByCawsNotation.Where(Function(ent) ent.Type = Entity.enumEntityType.User).ToList
            Else
                Return New List(Of Entity)
            End If

        Catch ex As Exception
            ' Any failure is wrapped in DorvaBexException, with the original kept as the inner
            ' exception.
            Throw New DorvaBexException("Could not get user entities by full CAWS number", ex)
        End Try

    End Function

    ''' <summary>
    ''' Renumbers user clauses based on the new full notation of the parents.
    ''' </summary>
    ''' <param name="userClauses">The user clauses to be renumbered.</param>
    ''' <param name="newFullNotation">The new notation of the parents.</param>
    ''' <remarks></remarks>
    <Obsolete("Needs to be implemented in 1.5 - TFS Issue: 5605")>
    Public Sub RenumberUserClauses(userClauses As List(Of Entity), newFullNotation As String)

        Try
            Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Renumbering user clauses in data store " & Me.URL)


        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Error renumbering user clauses in data store " & Me.URL & ". " & ex.Message)
            Throw New DorvaBexException("Error renumbering user clauses", ex)
        End Try

    End Sub

    Public Sub CheckoutAllExclusively()

        Try
            Dim m As IMultiplayerManager = Me.MultiplayerManager

            Dim checkouts As New List(Of ICheckoutItem)
            ' One checkout item is built per cached entity, and all of them go to the manager in a
            ' single call. An empty cache passes an empty list.
            For Each e As Entity In Me.CacheAccessor.Read(Of Entity)
                checkouts.Add(m.CreateCheckoutItem(e.EntityID, e.Notation))
            Next

            m.DoExclusiveCheckout(checkouts)

        Catch ex As Exception
            Throw
        End Try


    End Sub

    Public Sub UnCheckoutAllExclusively()

        Try
            Dim m As IMultiplayerManager = Me.MultiplayerManager

            'Typically we would never expect UnCheckout without
            'checkout, but the current implementation of this will
            'look for the appropriate checkins and perform them
            m.DoExclusiveCheckin()

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Gets the currently active Incomplete ValidatePolling's ID - empty if no active ValidatePolling exists
    ''' </summary>
    ''' <returns>The currently active Incomplete ValidatePolling's ID - empty if no active ValidatePolling (multiplayer polling record) exists </returns>
    ''' <remarks></remarks>
    Public Function GetIncompleteValidatePollingIDOrEmpty() As Guid

        'get the most recently inserted polling.
        Dim objActiveValidatePolling As ValidatePolling = Me.GetCurrentValidatePolling()

        ' Only the most recent polling by DateSaved is considered. If it is complete, the empty
        ' Guid is returned even when older incomplete pollings exist.
        If objActiveValidatePolling IsNot Nothing AndAlso objActiveValidatePolling.Complete = False Then ' Not complete

            Return objActiveValidatePolling.ValidatePollingID

        Else 'complete - i.e. the validation completed last time or there are no validation entries.

            Return Nothing ' Return an empty GUID

        End If

    End Function

    ''' <summary>
    ''' Returns Nothing when the cache holds no ValidatePolling rows.
    ''' </summary>
    Public Function GetCurrentValidatePolling() As ValidatePolling

        'get the current validate polling.
        Return (From vp In Me.CacheAccessor.Read(Of ValidatePolling)() Order By vp.DateSaved Descending).FirstOrDefault

    End Function
    Public Function GetValidateOptionsFromDb(Optional bForceReRead As Boolean = False) As String

        'Get the Validate Options from the db
        Dim strValidateOptionsXML As String = ""

        Try

            ' This reads the database directly rather than the cache, so it sees values written by
            ' SetValidateOptionsInDb straight away.
            Using cnnFlashCacheConnection As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
                'Without the connection open then we have no opportunity to flashcache and what's in the local cache we might as well read from the db.

                cnnFlashCacheConnection.Open()

                Using objOptionRepository = New OptionsRepository(Me, cnnFlashCacheConnection)
                    ' FirstOrDefault tolerates more than one Validate row here, whereas the write
                    ' path requires at most one.
                    Dim options As Options = objOptionRepository.GetAll(Function(n) (n.OptionKey = VALIDATE_OPTIONS_KEY)).FirstOrDefault

                    If options IsNot Nothing Then

                        strValidateOptionsXML = options.OptionValue

                    End If

                End Using

                'Release or close the connection (depending on whether our cache processing "Usage" concept is enabled or not). 
                cnnFlashCacheConnection.Close()

            End Using

        Catch
            Throw

        End Try

        ' Returns an empty string when no Validate row exists.
        Return strValidateOptionsXML

    End Function

    ''' <summary>
    ''' Sets the validateOptions for the current users data store in the database and updates the cache
    ''' </summary>
    ''' <param name="strOptionsXML"></param>
    ''' <remarks>In the data store, Validate options key only has 1 row. 
    ''' 1.5 doesn't require the user to select entities to be included when a book is updated. 
    ''' Renumbering options is rewritten using a completely different manner in 2.0 and hence this approach.
    ''' </remarks>
    Public Sub SetValidateOptionsInDb(strOptionsXML As String)

        Try

            ' The same key is used for both insert and update, so the value always lands in the
            ' single Validate row.
            Dim objOption As Options = New Options With {.OptionKey = VALIDATE_OPTIONS_KEY, .OptionValue = strOptionsXML, .ParentSpec = Me}

            Using cnnFlashCacheConnection As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
                'Without the connection open then we have no opportunity to flashcache and what's in the local cache we might as well read from the db.

                cnnFlashCacheConnection.Open()

                Using objOptionRepository = New OptionsRepository(Me, cnnFlashCacheConnection)

                    ' SingleOrDefault throws if more than one Validate row exists, which enforces
                    ' the one-row rule before anything is written. The read happens outside the
                    ' transaction.
                    Dim objExistingOptions As Options = objOptionRepository.GetAll(Function(n) (n.OptionKey = VALIDATE_OPTIONS_KEY)).SingleOrDefault()

                    Using objDBTransaction As IDbTransaction = cnnFlashCacheConnection.BeginTransaction

                        If objExistingOptions IsNot Nothing Then
                            'Update the existing options - reached only for the first row.

                            objOptionRepository.Update(objOption, objDBTransaction, Nothing)

                        Else
                            'Add new row in the db
                            objOptionRepository.Add(objOption, objDBTransaction, Nothing)

                        End If

                        ' If anything before Commit throws, the transaction is disposed without
                        ' committing, and the Add or Update does not take effect.
                        objDBTransaction.Commit()
                    End Using
                End Using

                'Release or close the connection (depending on whether our cache processing "Usage" concept is enabled or not). 
                cnnFlashCacheConnection.Close()

            End Using

        Catch
            Throw

        End Try

    End Sub


#Region "Paste Clause Processing"

    ''' <summary>
    ''' Cache accessor for access to each specification's elements
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Lazily initialised on first access.</remarks>
    Public ReadOnly Property CacheAccessor() As CacheAccessor
        Get
            ' The accessor is created on first use and then reused for the life of this
            ' specification.
            If m_objCacheAccesor Is Nothing Then
                m_objCacheAccesor = New CacheAccessor(Me)
            End If
            Return m_objCacheAccesor
        End Get
    End Property


    ''' <summary>
    ''' Reference to the object which keeps track of the changes to go into the db on the next save event. Note that this cannot be
    '''  set but is easy enough to change through the standard frameworks - to disconnect from changes coming into the usual save list then one can
    '''  set the spec's saveitmslist to a new instance of saveitemlist class - you'll need to set that up as a sync con however. 
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property SaveListManager() As SaveListManager
        Get
            ' Created on first use, so every caller shares one save list until the specification
            ' is discarded.
            If m_objSaveList Is Nothing Then
                m_objSaveList = New SaveListManager(Me)
            End If
            Return m_objSaveList
        End Get

    End Property

    ''' <summary>
    ''' The <see cref="SceManager"/> used to remind the user to save their work.
    ''' </summary>
    ''' <value>The <see cref="SceManager"/>.</value>
    Public ReadOnly Property SaveReminderManager() As ISaveReminderManager
        Get
            Return _saveReminderManager
        End Get
    End Property

    ''' <summary>
    ''' Sets the <see cref="SaveReminderManager"/> of this <see cref="Specification"/>, and
    ''' initialises it.
    ''' </summary>
    ''' <param name="saveReminderManager">The <see cref="ISaveReminderManager"/></param>
    ''' <remarks>In future, we should use Dependency Injection to complete this operation</remarks>
    Public Sub SetAndInitialiseSaveReminderManager(ByVal saveReminderManager As ISaveReminderManager)
        SetSaveReminderManager(saveReminderManager)
        ' Passing Nothing clears the manager and skips initialisation.
        If _saveReminderManager IsNot Nothing Then
            _saveReminderManager.InitialiseForJob(Me)
        End If
    End Sub

    Public Sub SetSaveReminderManager(ByVal saveReminderManager As ISaveReminderManager)
        _saveReminderManager = saveReminderManager
    End Sub

    Public Sub RaisePrimeCacheWithItems(ByVal sender As Object, ByVal e As PrimeCacheEventArgs)
        RaiseEvent PrimeCacheWithItems(sender, e)
    End Sub

    Public ReadOnly Property MultiplayerManager As IMultiplayerManager
        Get
            If _multiplayerManager Is Nothing Then
                ' Created on first use. Checkout and checkin share this one instance, so the
                ' checkin can find the checkouts made earlier.
                _multiplayerManager = MultiplayerFactory.CreateBinaryManager(Me.URL, Function() UserUtility.LoggedInUserID)
            End If
            Return _multiplayerManager
        End Get
    End Property


#End Region
#End Region

    Public Sub RaiseStageChangedNotification(ByVal objEntities As List(Of Entity), ByVal objKeywords As List(Of Keyword), ByVal newStage As enumStages)
        'Create a hashtable to pass recalc information through the system (also enables adding a batch aspect to the update)
        Dim userInfo As New Hashtable

        'Collect together all (new and old) entities and keywords 
        userInfo.Add("Specification", Me)
        userInfo.Add("CurrentStage", newStage)
        ' OldStage is read from the current Stage, so this must be raised before Stage is set to
        ' newStage. Otherwise both values would match.
        userInfo.Add("OldStage", Me.Stage)
        ' Both lists must not be Nothing. Arrays are passed, so later changes to the caller's
        ' lists do not reach the receivers.
        userInfo.Add("Entities", objEntities.ToArray())
        userInfo.Add("Keywords", objKeywords.ToArray())

        'Add dictionary to send necessary recalc information through the notification post
        NotificationCentre.DefaultCentre.PostNotification("SpecificationDataMapper.StageChanged", Me, userInfo)
    End Sub
End Class
