' Reads, writes and reshapes Entity records and their keywords, keyword-to-entity links,
' classification items, reports, schedules and parent-system links through the emSpecification
' object context that ConnectionFactory hands out. Methods that take a connection URL open their
' own context in a Using block and commit through SaveChanges(url, True). Methods that take a
' context work inside the caller's unit of work and, except CloneEntity, leave saving to the
' caller. Removal runs from RemoveEntity through RemoveEntityAndChildren and RemoveKeywords, which
' gather affected IDs into shared lists and record outcomes on the shared
' ValidateActionHelper.CurrentActionHelper, and then through SpiderEntity, which walks keyword
' links depth-first into a sorted list and an ID dictionary. The tree-map methods use that same
' spider. Most catch blocks log the message and then rethrow either a LorviVanException or, when
' that wrapper's IsLostConnection is set, a LorviVanLostConnectionException.
Imports LorviVan.Domain
Imports QUAVOVEXLogging
Imports System.Data.EntityClient
Imports System.IO
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Linq

Namespace Repositories
    Partial Public MustInherit Class EntityRepository

#Region "Constants"

        ''' <summary>
        ''' Class-level depth cap. SpiderEntity declares a local constant with the same name, and
        ''' inside that method the local one is the value that applies.
        ''' </summary>
        Private Const RECURSE_LIMIT As Integer = 9

#End Region

#Region "Add / Update / Remove Methods"

        ''' <summary>
        ''' Inserts one new entity in its own context, reuses the context's own copy of the
        ''' classification item, queues any validate guidance and commits everything with a single
        ''' SaveChanges. A failure anywhere before the save leaves nothing written.
        ''' </summary>
        Public Shared Sub AddEntity(ByVal strConnectionUrl As String, ByVal objEntity As Entity, ByVal lstVaidateGuidance As List(Of ValidateGuidance))

            ' Every failure inside this block, including a missing classification item or a
            ' Nothing guidance list, reaches the single catch below.
            Try

                'add to connection
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'need to get the classification item because we don not want to add a duplicate classification item
                    Dim objClassificationItem As ClassificationItem = Nothing
                    ' Only the ID of the incoming classification item is used. The row is re-read
                    ' so that the entity points at an object this context already tracks.
                    If objEntity.PrimaryClassificationItem IsNot Nothing Then

                        ' First throws InvalidOperationException when no classification item has
                        ' that ID, so an entity can't be added against an unknown classification
                        ' item.
                        objClassificationItem = objcontext.ClassificationItems.Where("it.ClassificationItemID = @id",
                                                                                    New ObjectParameter("id", objEntity.PrimaryClassificationItem.ClassificationItemID)).First
                    End If
                    ' The detached item is unhooked before AddToEntities because adding an object
                    ' graph puts every reachable object into the Added state. If the item stayed
                    ' attached, the save would insert it again as a new classification item.
                    objEntity.PrimaryClassificationItem = Nothing

                    'add entity
                    objcontext.AddToEntities(objEntity)

                    'set the primary classification item
                    objEntity.PrimaryClassificationItem = objClassificationItem

                    'add validate guidance, but don't save the repository (we'll do that at the bottom of the method)
                    For Each objValidateGuidance In lstVaidateGuidance
                        ' The guidance list must not be Nothing: For Each over Nothing throws
                        ' NullReferenceException. That exception is wrapped below, and the entity
                        ' is then never saved.
                        ValidateGuidanceRepository.AddValidateGuidance(objcontext, objValidateGuidance, False, False)
                    Next

                    'save changes
                    ' The write lock is only held around the save. All reads and changes before it
                    ' run without the lock.
                    objcontext.SaveChanges(strConnectionUrl, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using

            Catch ex As Exception
                ' The original exception becomes the inner exception of the wrapper.
                ' IsLostConnection, read from the wrapper, decides which of the two exception
                ' types the caller receives.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error adding entity", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Adds every entity in the array to one context and commits them with one SaveChanges, so
        ''' they are written together. There is no classification-item lookup here, so every object
        ''' reachable from each entity goes in with it as supplied. An empty array still reaches the
        ''' save, with nothing pending.
        ''' </summary>
        Public Shared Sub AddRangeOfEntities(ByVal strConnectionUrl As String, ByVal objEntities() As Entity)

            Try

                'add to connection
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'add entity
                    For Each objEntity As Entity In objEntities
                        ' AddToEntities attaches each entity together with its reachable graph in
                        ' the Added state.
                        objcontext.AddToEntities(objEntity)
                    Next

                    'save changes
                    objcontext.SaveChanges(strConnectionUrl, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error adding entities", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Removes one entity (logically or physically) in its own context and, for a successful
        ''' logical removal, records the matching accept or reject on the validate action tree. It
        ''' saves both with one SaveChanges. The Boolean result and objResults come from the context
        ''' overload, which does the actual removal.
        ''' </summary>
        Public Shared Function RemoveEntity(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objParentEntityID As Guid, ByRef objResults As Hashtable, Optional ByVal bPhysicallyRemove As Boolean = False) As Boolean
            Try
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Nothing is saved by this call. The changes it stages in objcontext are
                    ' committed by the SaveChanges further down.
                    Dim bResponse As Boolean = RemoveEntity(objcontext, objEntityID, objParentEntityID, objResults, bPhysicallyRemove)

                    ' "And" evaluates both operands. Only a successful logical removal updates
                    ' validate actions; a physical removal goes straight to the save.
                    If bResponse = True And bPhysicallyRemove = False Then

                        'update the validate action table
                        Dim vah As ValidateActionHelper = ValidateActionHelper.CurrentActionHelper
                        ' The helper is shared state that the caller prepares. When its ItemID
                        ' matches, this removal is the user's own accept or reject. Any other ID
                        ' means the entity is being removed because another removal reached it.
                        If vah.ItemID = objEntityID Then
                            ' GetIncompleteValidatePollingIDOrEmpty yields Guid.Empty when no
                            ' incomplete polling exists, and that value is passed on to
                            ' AcceptAction or RejectAction unchanged.
                            Dim objValidatePollingID As Guid = ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(strConnectionUrl)
                            ' When the helper is neither IsAccept nor IsReject, no validate action
                            ' is written and SuccessfullyUpdatedInDB keeps whatever value it
                            ' already had.
                            If ValidateActionHelper.CurrentActionHelper.IsAccept Then
                                ' The helper's IsAcceptRejectChildren flag decides whether the
                                ' accept also covers the item's children.
                                vah.SuccessfullyUpdatedInDB = ValidateActionRepository.AcceptAction(objcontext, objEntityID, vah.IsAcceptRejectChildren, objValidatePollingID, False, "")
                            ElseIf ValidateActionHelper.CurrentActionHelper.IsReject Then
                                ' Mirrors the accept branch, with the same children flag and the
                                ' same polling ID.
                                vah.SuccessfullyUpdatedInDB = ValidateActionRepository.RejectAction(objcontext, objEntityID, vah.IsAcceptRejectChildren, objValidatePollingID, False, "")
                            End If
                        Else
                            'the entity is being removed as a result of another entity being removed
                            'so reject any SUGGESTIONS in the tree
                            Dim objValidatePollingID As Guid = ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(strConnectionUrl)
                            ' A knock-on removal always rejects with the children flag True,
                            ' whatever the helper's own flag says.
                            vah.SuccessfullyUpdatedInDB = ValidateActionRepository.RejectAction(objcontext, objEntityID, True, objValidatePollingID, False, "")
                        End If


                        'tidy up
                        vah = Nothing

                    End If

                    'save changes
                    ' One save covers both the removal and the validate actions, so either both
                    ' are written or neither is.
                    objcontext.SaveChanges(strConnectionUrl, True) '---> WAIT UNTIL FILE IS AVAILABLE

                    ' Returning from inside the Using still disposes the context. The save has
                    ' already run at this point.
                    Return bResponse

                End Using

            Catch ex As LorviVanException
                ' An exception that is already a LorviVanException is logged and rethrown without
                ' another wrapper, so its lost-connection type and message reach the caller
                ' unchanged.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw ex

            Catch ex As Exception
                ' Every other exception is wrapped exactly as in the add and update methods.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error removing entity", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try
        End Function

        ''' <summary>
        ''' Stages the removal in the caller's context without saving. RemoveEntityAndChildren fills
        ''' the keyword, entity, link, schedule and parent-link collections. When the removal is not
        ''' a physical removal of a whole tree, SpiderEntity then collects everything reachable from
        ''' the removed links. Finally, all collections are packed into objResults for the caller.
        ''' </summary>
        Public Shared Function RemoveEntity(ByVal objContext As emSpecification, ByVal objEntityID As Guid, ByVal objParentEntityID As Guid, ByRef objResults As Hashtable, Optional ByVal bPhysicallyRemove As Boolean = False) As Boolean

            'store keywords to be updated
            Dim objAllKeywords As New Dictionary(Of Guid, Object)

            'store entities to be updated
            Dim objEntitiesRemoved As New List(Of Guid)
            ' Filled only by SpiderEntity; keyed by entity ID, so an entity reached through
            ' several removed links appears once.
            Dim objAllEntities As New Dictionary(Of Guid, Entity)
            Dim objOrphanedEntities As New Dictionary(Of Guid, Entity)
            Dim objSortedEntities As Dictionary(Of Guid, Entity)

            'keep track of links being removed
            Dim objLinkedEntitiesToRemove As New List(Of Guid)
            ' Stays empty in this method, so SpiderEntity fetches every entity from the context
            ' instead of taking it from a prefetched set.
            Dim objAllPreFetched As New Dictionary(Of Guid, Entity)

            'keep track of links to schedules being removed
            Dim objLinkedSchedulesToRemove As New List(Of Guid)

            'keep track of the parent entities being deleted
            Dim objParentLinkedEntitiesRemoved As New List(Of Guid)

            'remove entity, entities, keywords, guidance etc
            Dim bResponse As Boolean = EntityRepository.RemoveEntityAndChildren(objContext, objEntityID, objParentEntityID, objAllKeywords, objEntitiesRemoved, objLinkedEntitiesToRemove, objLinkedSchedulesToRemove, objParentLinkedEntitiesRemoved, bPhysicallyRemove)

            'check for orphaned entities if we're not removing the entire tree
            If objParentEntityID <> Guid.Empty OrElse (objParentEntityID = Guid.Empty AndAlso bPhysicallyRemove = False) Then

                'now find any entities that are orphaned
                objSortedEntities = New Dictionary(Of Guid, Entity)
                ' The spider runs unless the parent ID is Guid.Empty and bPhysicallyRemove is True
                ' at the same time, so a logical removal always runs it, even without a parent.
                ' The sorted list is local and is only filled as a side effect; the IDs reported
                ' back come from objAllEntities.
                Dim sortedEntities As New SortedList(Of String, Entity)(New StringComparer())
                Dim strSortKey As String = ""
                ' Passed as SpiderEntity's level argument and raised once per link: the first
                ' removed link starts at 0, the second at 1, and so on. Recursion depth and sort
                ' key start from their defaults for each link.
                Dim intLinkNumber As Integer = 0

                'loop through links that are being removed
                For Each objChildEntityID In objLinkedEntitiesToRemove

                    'spider
                    EntityRepository.SpiderEntity(objContext, objChildEntityID, sortedEntities, objAllEntities, objAllPreFetched, , strSortKey, intLinkNumber)
                    ' Because objAllEntities is shared across the loop, SpiderEntity stops at any
                    ' entity an earlier link already reached, so overlapping subtrees are visited
                    ' once.
                    intLinkNumber += 1
                Next
            End If

            ' objResults is ByRef and is always replaced, so anything the caller put in it before
            ' the call is lost. Each value is a Guid array, possibly empty.
            objResults = New Hashtable
            ' Keys come from the dictionary RemoveEntityAndChildren filled. The dictionary's
            ' values are not passed on.
            objResults.Add("KeywordsUpdated", objAllKeywords.Keys.ToArray)
            objResults.Add("EntitiesRemoved", objEntitiesRemoved.ToArray)
            ' Holds every entity the spider reached, which includes the linked children and all of
            ' their descendants, not only the direct link targets.
            objResults.Add("LinkedEntitiesToRemove", objAllEntities.Keys.ToArray) 'we want both links and the parent entities here
            objResults.Add("ScheduleLinksRemoved", objLinkedSchedulesToRemove.ToArray)
            objResults.Add("ParentLinkedEntities", objParentLinkedEntitiesRemoved.ToArray)
            Return bResponse
        End Function

        ''' <summary>
        ''' For each keyword of the entity, this marks or deletes the keyword's links, passes each
        ''' linked non-system entity to RemoveEntityAndChildren with this entity as its parent, and
        ''' rejects the keyword's validate action. It then deletes the keyword or marks it Excluded.
        ''' The ByRef lists collect IDs across the whole cascade.
        ''' </summary>
        Private Shared Sub RemoveKeywords(ByVal objContext As emSpecification, ByVal objEntity As Entity,
            ByRef objUniqueKeywords As Dictionary(Of Guid, Object), ByRef objEntitiesRemoved As List(Of Guid),
            ByRef objLinkedEntitiesToRemove As List(Of Guid), ByRef objLinkedSchedulesToRemove As List(Of Guid),
            Optional ByVal bPhysicallyRemove As Boolean = False)

            'get all keywords for the entity
            If objEntity.Keywords.IsLoaded = False Then objEntity.Keywords.Load()
            ' Snapshot into an array: deleting or detaching objects changes the live collection,
            ' and changing a collection while enumerating it would throw
            ' InvalidOperationException.
            Dim arrKeywords() As Keyword = objEntity.Keywords.ToArray
            For Each objKeyword As Keyword In arrKeywords

                ' Rebuilt for each keyword, so only entities linked through the current keyword
                ' get the cascading removal below.
                Dim lstLinkedEntities As New List(Of Entity)

                'update external document registers
                KeywordRepository.UpdatedExternalDocuments(objContext, objKeyword, True)

                'get all link-keyword-to-entities
                If objKeyword.LinkKeywordToEntities.IsLoaded = False Then objKeyword.LinkKeywordToEntities.Load()
                ' Second snapshot for the same reason: DeleteObject on a link removes it from
                ' LinkKeywordToEntities while the loop runs.
                Dim arrLinks() As LinkKeywordToEntity = objKeyword.LinkKeywordToEntities.ToArray
                For Each objLink In arrLinks

                    'keep track of the parent entities we want to remove (we'll deal with them later)
                    If objLink.EntityReference.IsLoaded = False Then objLink.EntityReference.Load()
                    ' Loads the link's Entity reference and keeps that entity for the cascading
                    ' removal below.
                    lstLinkedEntities.Add(objLink.Entity)

                    'remove links
                    objLinkedEntitiesToRemove.Add(objLink.ChildEntityID)
                    ' Physical removal: both navigation references are cleared before DeleteObject
                    ' so that the relationship entries go along with the link row.
                    If bPhysicallyRemove Then
                        objLink.Entity = Nothing
                        objLink.Keyword = Nothing
                        objContext.DeleteObject(objLink)
                    Else
                        ' Logical removal keeps the link row and only flags it, so the
                        ' relationship can still be read later.
                        objLink.Excluded = True
                    End If
                Next

                'remove linked entities
                For Each objLinkEntity In lstLinkedEntities
                    ' System entities are never removed through a keyword link; their link is
                    ' still excluded or deleted above. For the others, this entity becomes the
                    ' parent. A fresh list absorbs parent-link IDs that nobody reads afterwards.
                    ' Next, the keyword's own validate action is rejected with children True, and
                    ' the shared helper's SuccessfullyUpdatedInDB is overwritten for every
                    ' keyword, so after the loop it holds the outcome for the last keyword.
                    If Not objLinkEntity.Type = Entity.TYPE_SYSTEM Then
                        'NOTE LOGIC CHANGED to ensure suggestions are caught in the new world order
                        EntityRepository.RemoveEntityAndChildren(objContext, objLinkEntity.EntityID, objEntity.EntityID,
                                                                 objUniqueKeywords, objEntitiesRemoved, objLinkedEntitiesToRemove,
                                                                 objLinkedSchedulesToRemove, New List(Of Guid), bPhysicallyRemove)
                    End If
                Next

                'reject the keyword's action
                ValidateActionHelper.CurrentActionHelper.SuccessfullyUpdatedInDB =
                    ValidateActionRepository.RejectAction(objContext, objKeyword.KeywordID, True,
                                                          ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objContext), False, "")

                'remove the keyword
                If bPhysicallyRemove Then

                    'remove any user guidance first
                    If objKeyword.UserGuidances.IsLoaded = False Then objKeyword.UserGuidances.Load()
                    ' User guidance is deleted before the keyword itself, so those rows go out in
                    ' the same save as the keyword.
                    If objKeyword.UserGuidances.Any Then

                        'remove user guidance
                        Dim arrUserGuidance() As UserGuidance = objKeyword.UserGuidances.ToArray
                        For Each objUserguidance In arrUserGuidance
                            objContext.DeleteObject(objUserguidance)
                        Next
                    End If

                    ' Clearing both references detaches the keyword from its entity and its parent
                    ' keyword before deletion, so those relationships do not keep it in place.
                    objKeyword.Entity = Nothing
                    objKeyword.ParentKeyword = Nothing
                    ' DeleteObject throws InvalidOperationException for an object the context does
                    ' not track, so a keyword that is already Detached is skipped rather than
                    ' deleted.
                    If objKeyword.EntityState <> EntityState.Detached Then ' Need to do this check. We have context.

                        ' entity is somehow already deleted
                        ' since it is parent-child, we maybe invoke DeleteObject twice, then it cause error "EF did not delete some or all of the objects because they have already been marked for deletion"
                        ' this check we need to add in some similar logic, not only the removing entity (cut/delete)
                        objContext.DeleteObject(objKeyword)
                    End If

                Else
                    ' Logical removal leaves the keyword row in place, flagged, just as its links
                    ' were flagged above.
                    objKeyword.Excluded = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Copies the scalar values of the detached objEntity onto the tracked row and repoints its
        ''' primary classification item. It rewrites the display text inside the XML value of every
        ''' keyword that links to this entity, parks or unparks its validate actions, queues
        ''' guidance, and saves once. objKeywordsUpdated must not be Nothing. Keywords already in it
        ''' are skipped, and every keyword rewritten here is added.
        ''' </summary>
        Public Shared Sub UpdateEntity(ByVal strConnectionUrl As String, ByVal objEntity As Entity,
                              ByRef objKeywordsUpdated As Dictionary(Of Guid, Keyword), ByVal bIsParked As Boolean,
                              ByRef bValidateActionParkStatusChanged As Boolean, ByVal lstVaidateGuidance As List(Of ValidateGuidance))

            Try

                'add to connection
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The tracked row must be loaded first: ApplyCurrentValues throws
                    ' InvalidOperationException when no object with that key is attached. First
                    ' also throws when the ID does not exist.
                    Dim objCurrententity As Entity = objcontext.Entities.Where("it.EntityID = @id",
                                                            New ObjectParameter("id", objEntity.EntityID)).First

                    'update current values
                    objcontext.ApplyCurrentValues("Entities", objEntity)

                    'update primary classification item
                    If Not objEntity.PrimaryClassificationItem Is Nothing Then
                        ' Re-read by ID so the entity points at this context's copy. A Nothing
                        ' item in the input clears the link instead.
                        Dim objClassificationItem = objcontext.ClassificationItems.Where("it.ClassificationItemID = @id",
                                                        New ObjectParameter("id", objEntity.PrimaryClassificationItem.ClassificationItemID)).First
                        objCurrententity.PrimaryClassificationItem = objClassificationItem
                    Else
                        objCurrententity.PrimaryClassificationItem = Nothing
                    End If

                    'update all triggers linked to entities

                    'declare namespace
                    Dim xnsIFC As XNamespace = XNamespace.Get("")

                    'get required elements
                    Dim nLink As XName = xnsIFC.GetName("RlEnt")
                    ' The elements searched for are RlEnt elements whose id attribute holds an
                    ' entity ID, and the text replaced is in their Txt child.
                    Dim nLink_AttId As XName = xnsIFC.GetName("id")
                    Dim nElmText As XName = xnsIFC.GetName("Txt")

                    'update all link keywords
                    If Not objCurrententity.LinkKeywordToEntities.IsLoaded Then objCurrententity.LinkKeywordToEntities.Load()
                    ' These are the links whose child is this entity; each belongs to a keyword
                    ' that can mention this entity in its XML value.
                    For Each objLink As LinkKeywordToEntity In objCurrententity.LinkKeywordToEntities

                        'get keyword
                        If Not objLink.KeywordReference.IsLoaded Then objLink.KeywordReference.Load()
                        Dim objUpdatedKeyword As Keyword = objLink.Keyword
                        ' A link with no keyword is skipped. So is a keyword whose value is
                        ' Nothing, or one already in the dictionary, so no keyword is rewritten
                        ' twice in one call.
                        If objUpdatedKeyword IsNot Nothing Then

                            'if we have no keword value then we do not need to update anything (only free text allowed)
                            If objUpdatedKeyword.KeywordValue IsNot Nothing AndAlso
                                objKeywordsUpdated.ContainsKey(objUpdatedKeyword.KeywordID) = False Then

                                'load xml
                                Try
                                    ' PreserveWhitespace keeps the text nodes of the stored XML. A
                                    ' parse failure falls into the inner catch: the keyword keeps
                                    ' its old value, is not added to the dictionary, and the loop
                                    ' goes on to the next link.
                                    Dim objKeywordXML As XElement = XElement.Parse(objUpdatedKeyword.KeywordValue, LoadOptions.PreserveWhitespace)

                                    'get all references to references made by our entity (Guaranteed unique by UI)
                                    Dim arrLinks() As XElement = objKeywordXML.Descendants(nLink). _
                                                                    Where(Function(e) e.@id = objEntity.EntityID.ToString).ToArray
                                    ' The id attribute is compared as a string with Guid.ToString,
                                    ' which gives lowercase hex with hyphens, so the stored id has
                                    ' to use the same form to match.
                                    For Each objLinkXml In arrLinks
                                        'update text
                                        Dim strLinkText As String = objEntity.Title & " " & objEntity.Suffix
                                        strLinkText = strLinkText.TrimEnd
                                        ' In Visual Basic, Value on a collection of elements reads
                                        ' or writes the first element, so only the first Txt child
                                        ' of each RlEnt is replaced.
                                        objLinkXml.Elements(nElmText).Value = strLinkText
                                    Next

                                    'update xold element
                                    objUpdatedKeyword.KeywordValue = objKeywordXML.ToString

                                    'store the updated keyword
                                    objKeywordsUpdated.Add(objUpdatedKeyword.KeywordID, objUpdatedKeyword)

                                Catch ex As Exception
                                    'malformed xml
                                    Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                                End Try

                            End If

                        End If

                    Next


                    'update the validate action tree as necessary
                    If bIsParked Then
                        ' Parked entities have their validate actions parked. The result reaches
                        ' the caller through the ByRef flag.
                        bValidateActionParkStatusChanged = ValidateActionRepository.ParkItemActions(objcontext, objEntity.EntityID, ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objcontext), True)
                    Else
                        ' Unparking uses the same polling lookup, taken from the open context
                        ' rather than from the connection URL.
                        bValidateActionParkStatusChanged = ValidateActionRepository.UnparkItemActions(objcontext, objEntity.EntityID, ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objcontext), True)
                    End If

                    'add validate guidance, but don't save the repository (we'll do that at the bottom of the method)
                    For Each objValidateGuidance In lstVaidateGuidance
                        ' As in AddEntity, the guidance list must not be Nothing, and the guidance
                        ' is only staged here for the save that follows.
                        ValidateGuidanceRepository.AddValidateGuidance(objcontext, objValidateGuidance, False, False)
                    Next

                    'save changes
                    objcontext.SaveChanges(strConnectionUrl, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error updating entity", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Takes or re-enters a checkout on each listed entity, saves, and copies the stored
        ''' checkout fields back onto the caller's objects so it can see who holds each lock. For
        ''' example, user U on machine M checks out twice, giving count 2. Another user's call
        ''' leaves the row unchanged but still receives U's details. IDs not in the database are
        ''' left untouched.
        ''' </summary>
        Public Shared Function CheckoutEntities(ByVal strConnectionUrl As String, ByVal lstEntity As List(Of Entity), ByVal strLoggedInUserID As String, ByVal strCurrentMachineName As String) As List(Of Entity)

            Try
                ' Checked before any context opens; the thrown exception is wrapped below as
                ' "Error checking out entity".
                If String.IsNullOrEmpty(strLoggedInUserID) Then
                    Throw New Exception("User ID is null")
                End If

                ' One timestamp for the whole batch, so every entity locked or refreshed in this
                ' call gets the same CheckedOutTime.
                Dim objCheckoutTime As DateTime = DateTime.Now

                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    For Each objEntity As Entity In lstEntity

                        'get current entity object with checkout details
                        Dim objCurrententity As Entity = objcontext.Entities.Where("it.EntityID = @id",
                                                                New ObjectParameter("id", objEntity.EntityID)).FirstOrDefault
                        ' FirstOrDefault yields Nothing for an unknown ID, and that entity is
                        ' skipped, without an error and with its local fields left as they were.
                        If objCurrententity IsNot Nothing Then

                            'if not already checked out in the DB
                            If String.IsNullOrEmpty(objCurrententity.CheckedOutUserId) Then

                                objCurrententity.CheckedOutUserId = strLoggedInUserID
                                objCurrententity.CheckedOutTime = objCheckoutTime
                                objCurrententity.CheckedOutMachine = strCurrentMachineName
                                objCurrententity.CheckedOutLockCount = 1

                                'if already checked out, but by this user on this machine and keep current checkout and just update
                                'time stamp and increment the lock count
                            ElseIf objCurrententity.CheckedOutUserId = strLoggedInUserID And objCurrententity.CheckedOutMachine = strCurrentMachineName Then

                                objCurrententity.CheckedOutTime = objCheckoutTime
                                ' Each re-entry needs a matching UnCheckoutEntities call before
                                ' the lock is released.
                                objCurrententity.CheckedOutLockCount += 1

                            End If

                            'update checkout details locally
                            objEntity.CheckedOutUserId = objCurrententity.CheckedOutUserId
                            objEntity.CheckedOutTime = objCurrententity.CheckedOutTime
                            objEntity.CheckedOutMachine = objCurrententity.CheckedOutMachine
                            objEntity.CheckedOutLockCount = objCurrententity.CheckedOutLockCount
                        End If
                    Next

                    'save changes
                    ' All checkouts in the batch are saved together under the write lock.
                    objcontext.SaveChanges(strConnectionUrl, True) '---> WAIT UNTIL FILE IS AVAILABLE

                    ' The same list instance comes back, its entities carrying the stored checkout
                    ' fields.
                    Return lstEntity
                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error checking out entity", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Releases one level of checkout per listed entity for the given user and machine and
        ''' clears the holder once the count reaches zero. Starting from count 2, one call leaves 1
        ''' and the lock in place, and a second call leaves 0 and empty holder fields. Entities held
        ''' by others are not changed, but their local copies still get the stored values.
        ''' </summary>
        Public Shared Function UnCheckoutEntities(ByVal strConnectionUrl As String, ByVal lstEntity As List(Of Entity), ByVal strLoggedInUserID As String, ByVal strCurrentMachineName As String) As List(Of Entity)

            Try
                ' Same rule as checkout: an empty user ID is rejected, and the exception is
                ' wrapped as "Error unchecking out entity".
                If String.IsNullOrEmpty(strLoggedInUserID) Then
                    Throw New Exception("User ID is null")
                End If

                Dim objCheckoutTime As DateTime = DateTime.Now

                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    For Each objEntity As Entity In lstEntity

                        'get current entity object for checkout details
                        Dim objCurrententity As Entity = objcontext.Entities.Where("it.EntityID = @id",
                                                                New ObjectParameter("id", objEntity.EntityID)).FirstOrDefault
                        ' Unknown IDs are skipped without error, as in CheckoutEntities.
                        If objCurrententity IsNot Nothing Then

                            'if already checked out, but by this user and decrement the lock count
                            If objCurrententity.CheckedOutUserId = strLoggedInUserID And objCurrententity.CheckedOutMachine = strCurrentMachineName Then

                                'decrement the lock count
                                Dim intLockCount As Integer = objCurrententity.CheckedOutLockCount
                                ' The count never goes below zero, so a row already at zero that
                                ' still names this user stays at zero and is cleared.
                                If intLockCount > 0 Then
                                    intLockCount -= 1
                                End If
                                ' The lower count is written even when it is still above zero, so
                                ' a partial release is saved as well.
                                objCurrententity.CheckedOutLockCount = intLockCount

                                'if lock count is zero then uncheck out in DB
                                If intLockCount = 0 Then

                                    ' Time, user and machine are cleared together, so an empty
                                    ' CheckedOutUserId means the entity is free for
                                    ' CheckoutEntities.
                                    objCurrententity.CheckedOutTime = Nothing
                                    objCurrententity.CheckedOutUserId = Nothing
                                    objCurrententity.CheckedOutMachine = Nothing
                                End If
                            End If

                            'update checkout details locally
                            objEntity.CheckedOutUserId = objCurrententity.CheckedOutUserId
                            objEntity.CheckedOutTime = objCurrententity.CheckedOutTime
                            objEntity.CheckedOutMachine = objCurrententity.CheckedOutMachine
                            objEntity.CheckedOutLockCount = objCurrententity.CheckedOutLockCount
                        End If

                    Next

                    'save changes
                    objcontext.SaveChanges(strConnectionUrl, True) '---> WAIT UNTIL FILE IS AVAILABLE

                    ' The caller's list comes back, its entities refreshed with the stored
                    ' checkout state.
                    Return lstEntity
                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error unchecking out entity", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Force-clears checkouts whatever the holder or lock count. Each GUID is first looked up
        ''' as an entity; if found, the entity and every keyword it owns are released. Otherwise the
        ''' GUID is looked up as a keyword and released if found. A GUID that matches neither is
        ''' ignored, and all changes are saved together.
        ''' </summary>
        Public Shared Sub AdminUnCheckoutEntities(ByVal strConnectionUrl As String, ByVal lstGUIDs As List(Of Guid))
            'NB should be called from ADMIN UI ONLY WHICH REQUIRES UNC HELD TO SET UNC FOR ALL!!!
            Try

                'default empty vaues
                Dim objCheckoutTime As DateTime? = Nothing
                ' These Nothing values are written into every released row, which is how a free
                ' checkout is represented in the methods above.
                Dim strLoggedInUserID As String = Nothing
                Dim strCurrentMachineName As String = Nothing

                ' One context and one save for the whole list, so all releases are written
                ' together.
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    For Each objGUID As Guid In lstGUIDs

                        'get current entity object with checkout details
                        Dim objCurrententity As Entity = objcontext.Entities.Where("it.EntityID = @id",
                                                                New ObjectParameter("id", objGUID)).FirstOrDefault
                        ' A matching entity is handled here and the keyword lookup is skipped, so
                        ' the keyword branch runs only for GUIDs that are not entity IDs.
                        If objCurrententity IsNot Nothing Then

                            '--- This is known to be an enfForce Entity

                            objCurrententity.CheckedOutTime = objCheckoutTime
                            objCurrententity.CheckedOutUserId = strLoggedInUserID
                            objCurrententity.CheckedOutMachine = strCurrentMachineName
                            ' Lock count is forced to zero rather than decremented.
                            objCurrententity.CheckedOutLockCount = 0

                            'admin/supervisor has asked to UNC an entity
                            'need to ALSO unc all of its children keywords
                            If objCurrententity.Keywords.IsLoaded = False Then objCurrententity.Keywords.Load()

                            ' Includes every keyword the entity owns, excluded ones too, because
                            ' the loaded collection is not filtered.
                            For Each objKeyword As Keyword In objCurrententity.Keywords
                                objKeyword.CheckedOutTime = objCheckoutTime
                                objKeyword.CheckedOutUserId = strLoggedInUserID
                                objKeyword.CheckedOutMachine = strCurrentMachineName
                                objKeyword.CheckedOutLockCount = 0
                            Next

                        Else
                            '--- This is known to be a Keyword

                            Dim objFoundKeyword As Keyword = objcontext.Keywords.Where("it.KeywordID = @id",
                                                                    New ObjectParameter("id", objGUID)).FirstOrDefault
                            ' A GUID that is neither an entity ID nor a keyword ID changes
                            ' nothing.
                            If objFoundKeyword IsNot Nothing Then
                                objFoundKeyword.CheckedOutTime = objCheckoutTime
                                objFoundKeyword.CheckedOutUserId = strLoggedInUserID
                                objFoundKeyword.CheckedOutMachine = strCurrentMachineName
                                objFoundKeyword.CheckedOutLockCount = 0
                            End If

                        End If

                    Next

                    'save changes
                    objcontext.SaveChanges(strConnectionUrl, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error admin unchecking out entity and keywords", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

#End Region

#Region "Get Entity By GUID And Type Methods"

        ''' <summary>
        ''' Returns one entity detached from any context, with its classification item and
        ''' source-document links already loaded, or Nothing when the ID is unknown.
        ''' </summary>
        Public Shared Function GetEntityByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As Entity
            Try

                Dim objEntity As Entity
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' NoTracking keeps the result out of the context, and the Include paths load
                    ' the related data before the context is disposed, because nothing can be
                    ' loaded from a disposed context.
                    objEntity = objcontext.Entities.Where("it.EntityID = @id",
                           New ObjectParameter("id", objID)).Include("PrimaryClassificationItem").
                                      Include("LinkEntityToSourceDocuments.SourceDocument").
                                      Execute(MergeOption.NoTracking).
                                      FirstOrDefault
                End Using

                ' Nothing when no entity has the ID; the caller has to check for it.
                Return objEntity

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entity by id", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns every entity of one type, excluded ones included, ordered by SortOrder, detached
        ''' and with the same related data as GetEntityByID. No match gives an empty list.
        ''' </summary>
        Public Shared Function GetEntityByType(ByVal strConnectionUrl As String, ByVal intType As Integer) As List(Of Entity)

            Try

                Dim objEntities As List(Of Entity)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The ORDER BY is part of the predicate text, so the query itself sorts the
                    ' results by SortOrder.
                    objEntities = objcontext.Entities.Where("it.Type = @type ORDER BY it.SortOrder",
                           New ObjectParameter("type", intType)).Include("PrimaryClassificationItem").
                                      Include("LinkEntityToSourceDocuments.SourceDocument").
                                      Execute(MergeOption.NoTracking).
                                      ToList()
                End Using

                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entity by type", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Get entities of type 'Section'
        ''' Sorted by Primartclassification item notation
        ''' </summary>
        ''' <param name="strConnectionUrl">URL of spec</param>
        ''' <remarks></remarks>
        Public Shared Function GetAllEntities(ByVal strConnectionUrl As String) As List(Of Entity)
            'Category: Production
            Try

                ' Every entity of every type is returned, excluded ones included, because the
                ' query has no filter.
                Dim objEntities As List(Of Entity)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'fetch entities (with eager loading, LazyLoading will not work if spec goes offline
                    objEntities = objcontext.Entities.OrderBy("it.PrimaryClassificationItem.Notation").
                                      Include("PrimaryClassificationItem").
                                      Execute(MergeOption.NoTracking).ToList

                End Using

                ' An empty database gives an empty list, not Nothing.
                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entity by type", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Get entities from primary classification item notation
        ''' Returns items sorted first by PrimaryClassificationItem.Notation, then by sort order.
        ''' </summary>
        ''' <param name="strNotation">Notation to query (% appended automatically)</param>
        ''' <remarks></remarks>
        Public Shared Function GetSystemEntitiesByClassificationItemNotation(ByVal strConnectionUrl As String, ByVal strNotation As String) As List(Of Entity)

            Try

                ' Only Type 0 entities match. The notation is a prefix match, so "F10" matches
                ' both "F10_20" and "F100".
                Dim objEntities As List(Of Entity)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Results are sorted by notation first and SortOrder second, so entities that
                    ' share a notation keep their SortOrder sequence.
                    objEntities = objcontext.Entities.Where("it.Type = 0 AND it.PrimaryClassificationItem.Notation LIKE @notation ORDER BY it.PrimaryClassificationItem.Notation, it.SortOrder",
                           New ObjectParameter("notation", strNotation & "%")).Include("PrimaryClassificationItem").
                                      Include("LinkEntityToSourceDocuments.SourceDocument").
                                      Execute(MergeOption.NoTracking).
                                      ToList()
                End Using

                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by classification item notation", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Get entities from primary classification item notation and suffix
        ''' Returns items sorted first by PrimaryClassificationItem.Notation, then by sort order.
        ''' </summary>
        ''' <param name="strNotation">Notation to query (% appended automatically)</param>
        ''' <remarks></remarks>
        Public Shared Function GetSystemEntitiesByClassificationItemNotation(ByVal strConnectionUrl As String, ByVal strNotation As String, ByVal strSuffix As String) As List(Of Entity)

            Try

                ' Adds an exact suffix match on top of the Type 0 and notation-prefix filter of
                ' the overload above.
                Dim objEntities As List(Of Entity)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objEntities = objcontext.Entities.Where("it.Type = 0 AND it.Suffix = @suffix AND it.PrimaryClassificationItem.Notation LIKE @notation ORDER BY it.PrimaryClassificationItem.Notation, it.SortOrder",
                           New ObjectParameter("suffix", strSuffix),
                           New ObjectParameter("notation", strNotation & "%")).Include("PrimaryClassificationItem").
                                      Include("LinkEntityToSourceDocuments.SourceDocument").
                                      Execute(MergeOption.NoTracking).
                                      ToList()
                End Using

                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by classification item notation", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Get ALL entities from primary classification item notation
        ''' Returns items sorted first by PrimaryClassificationItem.Notation, then by sort order.
        ''' </summary>
        ''' <param name="strNotation">Notation to query (% appended automatically)</param>
        ''' <remarks></remarks>
        Public Shared Function GetAllEntitiesByClassificationItemNotation(ByVal strConnectionUrl As String, ByVal strNotation As String) As List(Of Entity)

            Try
                ' No type filter here, so entities of every type with a matching notation prefix
                ' are returned, detached and with source documents loaded.
                Dim objEntities As List(Of Entity)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objEntities = objcontext.Entities.Where("it.PrimaryClassificationItem.Notation LIKE @notation ORDER BY it.PrimaryClassificationItem.Notation, it.SortOrder",
                           New ObjectParameter("notation", strNotation & "%")).Include("PrimaryClassificationItem").
                                      Include("LinkEntityToSourceDocuments.SourceDocument").
                                      Execute(MergeOption.NoTracking).
                                      ToList()
                End Using

                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by classification item notation", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Get entities from primary classification item notation and suffix.
        ''' Returns items sorted by PrimaryClassificationItem.Notation.
        ''' </summary>
        ''' <param name="strNotation">Notation to query (% appended automatically)</param>
        ''' <remarks></remarks>
        Public Shared Function GetAllEntitiesByClassificationItemNotation(ByVal strConnectionUrl As String, ByVal strNotation As String, ByVal strSuffix As String) As List(Of Entity)

            Try

                ' Unlike the other notation queries, this one sorts only by notation and loads no
                ' source documents.
                Dim objEntities As List(Of Entity)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objEntities = objcontext.Entities.Where("it.Suffix = @suffix AND it.PrimaryClassificationItem.Notation LIKE @notation ORDER BY it.PrimaryClassificationItem.Notation",
                           New ObjectParameter("suffix", strSuffix),
                           New ObjectParameter("notation", strNotation & "%")).Include("PrimaryClassificationItem").
                                      Execute(MergeOption.NoTracking).
                                      ToList()
                End Using

                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by classification item notation", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try

        End Function

        ''' <summary>
        ''' Get entities from primary classification item notation
        ''' Returns items sorted first by PrimaryClassificationItem.Notation.
        ''' </summary>
        ''' <param name="strNotation">Notation to query (an array is used to allow for ranges, such as F10 / F20)</param>
        ''' <remarks></remarks>
        Public Shared Function GetEntitiesByRangeOfClassificationItemNotation(ByVal strConnectionUrl As String, ByVal objNotations() As String) As List(Of Entity)

            ' Collects the results of every notation prefix before the in-memory sort.
            Dim objAllEntities As New List(Of Entity)

            Try
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' One query per prefix. Overlapping prefixes such as "F1" and "F10" return the
                    ' same entity twice, because the lists are appended without removing
                    ' duplicates.
                    For Each strNotation In objNotations
                        Dim objEntities As List(Of Entity) = objcontext.Entities.Where("it.PrimaryClassificationItem.Notation LIKE @notation",
                              New ObjectParameter("notation", strNotation & "%")).Include("PrimaryClassificationItem").
                                         Execute(MergeOption.NoTracking).
                                         ToList()
                        ' Results are appended in the order the prefixes were given; only the sort
                        ' below reorders them.
                        objAllEntities.AddRange(objEntities)
                    Next

                End Using

                'correct sort order
                objAllEntities = objAllEntities.OrderBy(Function(e As Entity) e.PrimaryClassificationItem.Notation).ToList

                ' Each entity here matched a notation LIKE filter, so each has a classification
                ' item to sort by. OrderBy is stable, so entities with equal notations keep the
                ' order in which they were fetched.
                Return objAllEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by classification item notation", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Get entities from list of entities IDs
        ''' </summary>
        ''' <param name="strConnectionUrl">URL for spec</param>
        ''' <param name="lstEntityIDs">GUIDs of entities to fetch</param>
        ''' <param name="bIncludeExcluded">Whether to include excluded entities (False by default)</param>
        ''' <returns>List of found entities (will omit any not found in db)</returns>
        ''' <remarks></remarks>
        Public Shared Function GetEntitiesByEntityIDs(ByVal strConnectionUrl As String, ByVal lstEntityIDs As List(Of Guid),
                                                    Optional ByVal bIncludeExcluded As Boolean = False) As List(Of Entity)

            ' Holds only the entities that were found, in the order their IDs were requested.
            Dim lstFoundEntities As New List(Of Entity)

            Try
                ' The entities come back tracked by this context, and it is disposed before
                ' returning, so only properties already loaded can be used afterwards.
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'loop through Guids requested
                    For Each objEntityID As Guid In lstEntityIDs

                        Dim objFoundEntity As Entity

                        'fetch entity (only include exclusions if requested)
                        If bIncludeExcluded Then
                            ' One query per ID. A duplicated ID returns the same tracked instance
                            ' twice and adds it twice.
                            objFoundEntity = objContext.Entities.Where(Function(e) e.EntityID = objEntityID).FirstOrDefault
                        Else
                            ' The default path drops entities flagged Excluded, so they are left
                            ' out just as unknown IDs are.
                            objFoundEntity = objContext.Entities.Where(
                                Function(e) e.EntityID = objEntityID And e.Excluded = False).FirstOrDefault
                        End If

                        'add to final list
                        If objFoundEntity IsNot Nothing Then
                            ' IDs with no match, or with only an excluded match, leave no entry,
                            ' so the list can be shorter than the ID list.
                            lstFoundEntities.Add(objFoundEntity)
                        End If
                    Next

                End Using

                Return lstFoundEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by ranges of IDs", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

#End Region

#Region "Spider Entity Tree"

        ''' <summary>
        ''' Get a linear list of child entities, sortable by notation
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <param name="objEntityID"></param>
        ''' <param name="strNotation"></param>
        ''' <param name="intApproxNumEntities"></param>
        ''' <param name="objSortedEntities"></param>
        ''' <param name="bSpiderChildren">Whether to spider parent and all children, or just parent</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetObjectMapForEntityID(ByVal objContext As emSpecification,
            ByVal objEntityID As Guid, ByVal strNotation As String, ByRef intApproxNumEntities As Integer,
            ByRef objSortedEntities As SortedList(Of String, Entity), ByVal bSpiderChildren As Boolean) As Entity

            ' strNotation must contain an underscore: LastIndexOf returns -1 otherwise, and
            ' Substring(0, -1) throws ArgumentOutOfRangeException, which is wrapped below. For
            ' "F10_20" the parent notation is "F10".
            Try

                'get parent notation
                Dim strParentEntityNotation As String = strNotation.Substring(0, strNotation.LastIndexOf("_"))

                ' get entity tree maps
                Dim objAllEntities As New Dictionary(Of Guid, Entity)
                ' Filled by SpiderEntity with keys built from cleaned notation plus sort order, so
                ' duplicate keys make SortedList.Add throw.
                Dim objSpideredEntities As New SortedList(Of String, Entity)(New StringComparer())
                ' An empty prefetched set means SpiderEntity queries the context for every entity.
                Dim objAllPreFetched As New Dictionary(Of Guid, Entity) 'pass empty list in next

                'estimate number of entities
                intApproxNumEntities = objAllPreFetched.Count

                'spider entity
                EntityRepository.SpiderEntity(objContext, objEntityID, objSpideredEntities, objAllEntities, objAllPreFetched, 0, "", 0, bSpiderChildren)

                'return entirely sorted entity tree
                objSortedEntities = objSpideredEntities
                ' The root is always in the dictionary at this point: the dictionary started empty
                ' and recursion starts at 0, so SpiderEntity always stores the entity it was given
                ' unless its fetch throws.
                Return objAllEntities(objEntityID)

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting object map for entity", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Loads every entity whose notation starts with strNotation, together with its keywords,
        ''' parent keywords, links to child entities and contract links. It posts a progress
        ''' notification per entity and returns the entities in ClauseNumberComparer order. The
        ''' entities stay tracked in the caller's context.
        ''' </summary>
        Public Shared Function GetObjectMapForWorkSection(ByVal objContext As emSpecification,
                                                   ByVal strNotation As String,
                                                   ByVal objNotificationCentre As Object) As List(Of Entity)

            Try

                ' The notification centre is typed as Object, so PostNotification is resolved late
                ' at run time and any object that has a compatible PostNotification method works.
                Dim objQuery As ObjectQuery(Of Entity)
                ' Each entity is key and value at once. SortedList.Add throws ArgumentException
                ' when the comparer finds a key equal to one already present.
                Dim objSortedEntities As New SortedList(Of Entity, Entity)(New ClauseNumberComparer())
                Dim loadCount As Integer = 0
                Dim totalCount As Integer = 0

                objQuery = objContext.Entities.Where("it.PrimaryClassificationItem.Notation LIKE @notation",
                       New ObjectParameter("notation", strNotation & "%")).
                       Include("PrimaryClassificationItem").
                       Include("Keywords")

                ' Count runs a query of its own, and the For Each below runs the main query again,
                ' so the total comes from a separate round trip.
                totalCount = objQuery.Count
                'fetch entities (with eager loading, LazyLoading will not work if spec goes offline
                For Each objEntity As Entity In objQuery

                    'get keywords
                    For Each objKeyword In objEntity.Keywords

                        'get keyword's parent
                        objKeyword.ParentKeywordReference.Load()

                        'get linked entities
                        objKeyword.LinkKeywordToEntities.Load()
                        ' Loads the child entity behind each link, so the returned map holds the
                        ' first level of linked entities.
                        For Each objLinkToChildEntity In objKeyword.LinkKeywordToEntities

                            'get child entity
                            objLinkToChildEntity.EntityReference.Load()
                        Next
                    Next

                    'get all other linked entities
                    objEntity.LinkEntityToContracts.Load()
                    ' Contract links and their contracts are loaded so the map carries them as
                    ' well.
                    For Each objLinkToContract In objEntity.LinkEntityToContracts
                        objLinkToContract.ContractReference.Load()
                    Next

                    'store in collection (sorted by clause number)
                    objSortedEntities.Add(objEntity, objEntity)

                    'send notification as we parse
                    Dim objNotification As Hashtable = New Hashtable
                    ' Index runs from 1 to totalCount, so the last notification has Index equal to
                    ' Total.
                    loadCount += 1
                    objNotification.Item("Index") = loadCount
                    objNotification.Item("Total") = totalCount
                    objNotificationCentre.PostNotification("EntityDataMapper.LoadEditorProgress", Nothing, objNotification)
                Next

                ' Keys already come in comparer order; the values are the same objects.
                Return objSortedEntities.Keys.ToList

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting object map for worksection", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Depth-first walk from one entity through its keywords' links to child entities. Each
        ''' entity reached is stored once in objAllEntities by ID and once in objEntities by a key
        ''' made from its cleaned notation plus its SortOrder, and its guidance, schedules, source
        ''' documents and the parent side of its links are loaded. There is no catch here, so errors
        ''' reach the caller unchanged.
        ''' </summary>
        Public Shared Sub SpiderEntity(ByVal objContext As emSpecification, ByVal objEntityID As Guid,
                                ByRef objEntities As SortedList(Of String, Entity), ByRef objAllEntities As Dictionary(Of Guid, Entity), ByRef objPreFetched As Dictionary(Of Guid, Entity), Optional ByVal intRecursionNumber As Integer = 0, Optional ByVal strSortKey As String = "", Optional ByVal intLLevel As Integer = 0, Optional ByVal bSpiderChildren As Boolean = True)

            ' The root is depth 0, so entities from depth 0 to 9 are stored and anything deeper is
            ' never fetched.
            Const RECURSE_LIMIT As Integer = 9

            'do we already have the entity, and are we not interested in it's children?
            If objAllEntities.ContainsKey(objEntityID) Then Exit Sub

            'we need to do this before entity framework messes with our datasets
            If intRecursionNumber > RECURSE_LIMIT Then Exit Sub

            'get entity
            Dim objEntity As Entity
            Dim strNotation As String
            ' A prefetched entity is taken as it stands, without the three LoadProperty calls
            ' below.
            If objPreFetched.ContainsKey(objEntityID) Then

                'get entity from prefetched dataset
                objEntity = objPreFetched(objEntityID)
            Else

                'fetch object
                objContext.ContextOptions.LazyLoadingEnabled = True
                ' Lazy loading is switched on in the caller's context and stays on after this
                ' method returns. First throws when a link points at an ID with no entity.
                objEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).First
                ' The classification item must be present, because its Notation builds the sort
                ' key below; a missing item throws NullReferenceException.
                objContext.LoadProperty(objEntity, "PrimaryClassificationItem")
                objContext.LoadProperty(objEntity, "Keywords")
                objContext.LoadProperty(objEntity, "LinkKeywordToEntities")
            End If

            'store entity
            If objAllEntities.ContainsKey(objEntityID) = False Then
                objAllEntities.Add(objEntityID, objEntity)
                strNotation = objEntity.PrimaryClassificationItem.Notation
                ' Each underscore and each letter followed by a lowercase letter is removed, then
                ' the sort order is appended. For example "F10_20" with SortOrder 3 becomes
                ' "F10203", and "F10_Ab" with SortOrder 1 becomes "F101".
                Dim strNotationCleaned As String = System.Text.RegularExpressions.Regex.Replace(strNotation, "_|[A-z][a-z]", "")
                strNotationCleaned = strNotationCleaned & CType(objEntity.SortOrder, String)
                ' SortedList.Add throws ArgumentException when another entity already produced the
                ' same cleaned key, and the exception ends the whole walk.
                objEntities.Add(strNotationCleaned, objEntity)
            End If




            'get user guidance if not loaded (but not if already deleted in UI so as to avoid multi container coonflict crash)
            If objEntity.EntityState <> EntityState.Deleted AndAlso objEntity.UserGuidances.IsLoaded = False Then objEntity.UserGuidances.Load()

            'get linked schedules
            If objEntity.LinkEntityToSchedules.IsLoaded = False Then objEntity.LinkEntityToSchedules.Load()
            ' Each schedule behind the entity's schedule links is loaded so it can be shown
            ' without another query.
            If objEntity.LinkEntityToSchedules.Any Then

                'load schedules for viewing
                For Each objLinkEntityToSchedule In objEntity.LinkEntityToSchedules

                    objLinkEntityToSchedule.ScheduleReference.Load()

                Next
            End If

            'get linked source documents
            If objEntity.LinkEntityToSourceDocuments.IsLoaded = False Then objEntity.LinkEntityToSourceDocuments.Load()
            ' Source documents are loaded through each link, in the same way as schedules.
            If objEntity.LinkEntityToSourceDocuments.Any Then

                'load source document for viewing
                For Each objLinkEntityToSourceDocument In objEntity.LinkEntityToSourceDocuments

                    'load source documnet for viewing
                    objLinkEntityToSourceDocument.SourceDocumentReference.Load()

                Next
            End If

            'get all link-keyword-to-entities
            If objEntity.LinkKeywordToEntities.IsLoaded = False Then objEntity.LinkKeywordToEntities.Load()
            ' These are the links where this entity is the child. The keyword, the keyword's
            ' owning entity and that entity's classification item are loaded so the parent side
            ' can be displayed, but the walk never goes upward through them.
            If objEntity.LinkKeywordToEntities.Any Then

                'get all child entities
                For Each objLink In objEntity.LinkKeywordToEntities

                    'get keyword
                    If objLink.KeywordReference.IsLoaded = False Then objLink.KeywordReference.Load()

                    'get entity
                    If objLink.Keyword.EntityReference.IsLoaded = False Then objLink.Keyword.EntityReference.Load()

                    'get entity
                    If objLink.Keyword.Entity IsNot Nothing Then
                        ' A keyword with no owning entity is skipped, so only existing parents get
                        ' their classification item loaded.
                        If objLink.Keyword.Entity.PrimaryClassificationItemReference.IsLoaded = False Then objLink.Keyword.Entity.PrimaryClassificationItemReference.Load()
                    End If
                Next
            End If

            'do we want to spider children?
            If bSpiderChildren = True Then

                'get keywords in order
                Dim allKeywords = From k In objEntity.Keywords
                                  Order By k.SortOrder
                                  Select k

                'get children
                For Each objKeyword As Keyword In allKeywords

                    'get user guidance
                    If objEntity.UserGuidances.IsLoaded = False Then objEntity.UserGuidances.Load()

                    ' Links are followed whether or not they are flagged Excluded, since no filter
                    ' is applied.
                    If objKeyword.LinkKeywordToEntities.IsLoaded = False Then objKeyword.LinkKeywordToEntities.Load()

                    'get links in order
                    Dim allLinks = From l In objKeyword.LinkKeywordToEntities
                                  Order By l.SortOrder
                                  Select l

                    ' Keywords are visited by SortOrder and, within each keyword, links by
                    ' SortOrder, which fixes which path reaches a shared entity first. An entity
                    ' is expanded only on its first visit.
                    If objKeyword.LinkKeywordToEntities.Any Then

                        'get all child links
                        For Each objLink In allLinks

                            'get child entities
                            Dim strNewSortKey As String = ""
                            ' Depth and level both grow by one for each step down. bSpiderChildren
                            ' is passed on, so it is always True at this point.
                            SpiderEntity(objContext, objLink.ChildEntityID, objEntities, objAllEntities, objPreFetched, intRecursionNumber + 1, strNewSortKey, intLLevel + 1, bSpiderChildren)

                        Next
                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Builds a child sort key by appending the keyword number and the link number to the
        ''' parent's key: parent "12", keyword 3, link 4 gives "1234", and with an empty parent key
        ''' the same numbers give "34".
        ''' </summary>
        Private Shared Function GetSortKeyForLinkedEntity(ByVal strParentSortKey As String, ByVal intKeywordNumber As Integer, ByVal intLinkNumber As Integer, ByVal objKeyword As Keyword) As String

            'concatonate sort keywords
            Dim strSortKey As String
            If String.IsNullOrEmpty(strParentSortKey) = False Then

                'for items other than actual source, we want to position based on the original target rather than the duplicate
                strSortKey = strParentSortKey & intKeywordNumber.ToString & intLinkNumber.ToString
            Else
                strSortKey = intKeywordNumber.ToString & intLinkNumber.ToString
            End If

            Return strSortKey
        End Function

#End Region

#Region "Get Project Object Map Methods"

        ''' <summary>
        ''' Get project scope map (i.e. all project systems sorted by notation and containing all out of scope linked entities sorted by notation
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <param name="objSystems"></param>
        ''' <remarks></remarks>
        Public Shared Sub GetObjectMapForProjectScope(ByVal objContext As emSpecification,
                                                        ByRef objSystems As List(Of Entity),
                                                        ByRef objClassificationItems As List(Of ClassificationItem),
                                                        ByVal objNotificationCentre As Object)

            ' Loads every non-excluded system, with its keywords, classification item and that
            ' item's ancestors up three levels. It posts a progress notification per system and
            ' returns the systems plus the distinct ancestor classification items, shortest
            ' notation first. The systems' own classification items are not included in that list.
            Try

                'store all classification items for project scope segments (from all project scope entities and all out of scope linked entities)
                Dim objAllClassificationItems As New Dictionary(Of Guid, ClassificationItem)

                'fetch entities (with eager loading, LazyLoading will not work if spec goes
                'offline as other data repositories are called recursively and causes seg faults)
                Dim loadCount As Integer = 0

                ' Set from the system count once the query runs, so each notification reports the
                ' same total.
                Dim totalCount As Integer = 0

                ' ToList runs the query once; every system after that is tracked in the caller's
                ' context and completed with Load calls.
                objSystems = objContext.Entities.Where("it.Type = 0 AND it.Excluded = false").OrderBy("it.SortOrder, it.PrimaryClassificationItem.Notation, it.Suffix").ToList
                totalCount = objSystems.Count

                For Each objEntity As Entity In objSystems

                    'get primary classification item
                    If objEntity.PrimaryClassificationItemReference.IsLoaded = False Then objEntity.PrimaryClassificationItemReference.Load()

                    'get all keywords
                    If objEntity.Keywords.IsLoaded = False Then objEntity.Keywords.Load()

                    ' get primary classification item for section (i.e. root item) NOTE entity classification item only applies to the entities segment not the parten system, ie SSSS.MMM
                    ' CI = classificationItem
                    Dim objClassificationItem_System As ClassificationItem = objEntity.PrimaryClassificationItem
                    ' Each system's item must have a parent, a grandparent and a
                    ' great-grandparent. A missing level throws NullReferenceException, which is
                    ' wrapped below.
                    If objClassificationItem_System.ParentClassificationItemReference.IsLoaded = False Then objClassificationItem_System.ParentClassificationItemReference.Load()
                    Dim objParentClassificationItem_CFL As ClassificationItem = objClassificationItem_System.ParentClassificationItem

                    ' ... delve down notation chain
                    If objAllClassificationItems.ContainsKey(objParentClassificationItem_CFL.ClassificationItemID) = False Then
                        If objParentClassificationItem_CFL.ClassificationReference.IsLoaded = False Then objParentClassificationItem_CFL.ClassificationReference.Load()
                        objAllClassificationItems.Add(objParentClassificationItem_CFL.ClassificationItemID, objParentClassificationItem_CFL)
                        If objParentClassificationItem_CFL.ParentClassificationItemReference.IsLoaded = False Then objParentClassificationItem_CFL.ParentClassificationItemReference.Load()
                        Dim objParentClassificationItem_DIV As ClassificationItem = objParentClassificationItem_CFL.ParentClassificationItem
                        ' The second level goes through the same check, so shared grandparents are
                        ' added once.
                        If objAllClassificationItems.ContainsKey(objParentClassificationItem_DIV.ClassificationItemID) = False Then
                            If objParentClassificationItem_DIV.ClassificationReference.IsLoaded = False Then objParentClassificationItem_DIV.ClassificationReference.Load()
                            objAllClassificationItems.Add(objParentClassificationItem_DIV.ClassificationItemID, objParentClassificationItem_DIV)
                            If objParentClassificationItem_DIV.ParentClassificationItemReference.IsLoaded = False Then objParentClassificationItem_DIV.ParentClassificationItemReference.Load()
                            Dim objParentClassificationItem_Spec As ClassificationItem = objParentClassificationItem_DIV.ParentClassificationItem
                            If objAllClassificationItems.ContainsKey(objParentClassificationItem_Spec.ClassificationItemID) = False Then
                                If objParentClassificationItem_Spec.ClassificationReference.IsLoaded = False Then objParentClassificationItem_Spec.ClassificationReference.Load()
                                ' The third level is the last one collected; nothing above it is
                                ' loaded.
                                objAllClassificationItems.Add(objParentClassificationItem_Spec.ClassificationItemID, objParentClassificationItem_Spec)
                            End If
                        End If
                    End If

                    'send notification as we parse project scope
                    Dim objNotification As Hashtable = New Hashtable
                    ' Index runs from 1 up to the number of systems.
                    loadCount += 1
                    objNotification.Item("Index") = loadCount
                    objNotification.Item("Total") = totalCount
                    objNotificationCentre.PostNotification("EntityDataMapper.LoadEditorProgress", Nothing, objNotification)

                Next

                'order classification items
                objClassificationItems = objAllClassificationItems.Values.OrderBy(Function(ci As ClassificationItem) ci.Notation.Length). _
                                                                    ThenBy(Function(ci As ClassificationItem) ci.Notation).ToList

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting object map for project scope document", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Get project revision map (i.e. all project systems sorted by notation)
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <param name="objSystems"></param>
        ''' <remarks></remarks>
        Public Shared Sub GetObjectMapForProjectRevision(ByVal objContext As emSpecification,
                                                          ByRef objSystems As List(Of Entity))
            ' Returns every Type 0 entity with its classification item and keywords, tracked in
            ' the caller's context and sorted by SortOrder, notation and suffix.
            Try
                'fetch entities (with eager loading, LazyLoading will not work if spec goes
                'offline as other data repositories are called recursively and causes seg faults)
                'excluded systems are included in the project revision
                objSystems = objContext.Entities.Where("it.Type = 0").
                                 Include("PrimaryClassificationItem").
                                 Include("Keywords").
                                 OrderBy("it.SortOrder, it.PrimaryClassificationItem.Notation, it.Suffix").ToList

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting object map for project revision", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

#End Region

#Region "Get Schedule Object Map"

        ''' <summary>
        ''' Loads the entities whose notation equals strNotation exactly, with keywords, parent
        ''' keywords and the parent side of each incoming link, and returns them in SortOrder.
        ''' </summary>
        Public Shared Function GetObjectMapForSchedule(ByVal objContext As emSpecification, ByVal strNotation As String) As List(Of Entity)

            Try
                ' get all project scope entities, ordered by sort order
                'fetch entities (with eager loading, LazyLoading will not work if spec goes
                'offline as other data repositories are called recursively and causes seg faults)
                Dim objQuery As ObjectQuery(Of Entity)
                ' Exact equality, so unlike the prefix queries, "F10" does not match "F10_20".
                objQuery = objContext.Entities.Where("it.PrimaryClassificationItem.Notation = @notation",
                           New ObjectParameter("notation", strNotation)).Include("PrimaryClassificationItem").
                                      Include("Keywords").
                                      OrderBy("it.SortOrder")

                ' Enumerating runs the query once; every Load call below issues an extra query
                ' against the same context.
                For Each objEntity As Entity In objQuery

                    'get all keywords
                    For Each objKeyword In objEntity.Keywords

                        'get keyword's parent
                        objKeyword.ParentKeywordReference.Load()
                    Next

                    'get all linked entities
                    If objEntity.LinkKeywordToEntities.IsLoaded = False Then objEntity.LinkKeywordToEntities.Load()
                    ' As in SpiderEntity, only the parent side of each incoming link is loaded; no
                    ' child entities are followed.
                    If objEntity.LinkKeywordToEntities.Any Then

                        For Each objLinkToChildEntity In objEntity.LinkKeywordToEntities

                            'get child entity
                            If objLinkToChildEntity.KeywordReference.IsLoaded = False Then objLinkToChildEntity.KeywordReference.Load()
                            If objLinkToChildEntity.Keyword.EntityReference.IsLoaded = False Then objLinkToChildEntity.Keyword.EntityReference.Load()

                            'Enforce client crashed when delete section
                            If objLinkToChildEntity.Keyword.Entity IsNot Nothing Then
                                ' A keyword with no owning entity is skipped, so its missing
                                ' parent does not cause a NullReferenceException.
                                If objLinkToChildEntity.Keyword.Entity.PrimaryClassificationItemReference.IsLoaded = False Then
                                    objLinkToChildEntity.Keyword.Entity.PrimaryClassificationItemReference.Load()
                                End If
                            End If
                        Next

                    End If
                Next

                'return list
                Return objQuery.ToList

            Catch ex As Exception
                ' The context is the caller's, so the wrapped exception leaves the caller's unit
                ' of work as it was when the error occurred.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting object map for schedule", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

#End Region

#Region "Get Summary Data Methods"

        Public Shared Function GetLastSuffix(ByVal strConnectionUrl As String, ByVal strCawsNotation As String) As String

            Try
                ' An empty string is returned when no keyword matches or the last match has no
                ' value.
                Dim strResult As String = ""
                Dim objKeywords As List(Of Keyword)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Matches non-excluded Text keywords whose keyword ID starts with the notation
                    ' and ends with the fixed tail, ordered by their raw stored value as text.
                    objKeywords = objcontext.Keywords.Where("it.KeywordType = @type AND it.Excluded = false AND it.QUAVOVEXKeywordID LIKE @notation",
                           New ObjectParameter("type", Keyword.eKeywordType.Text),
                           New ObjectParameter("notation", strCawsNotation & "%_U_Tpe")).
                                                OrderBy("it.KeywordValue").
                                                ToList()
                End Using

                'get the PN keyword value of the last suffix
                If objKeywords.Any Then
                    ' The last entry in text order is the greatest stored value; the list is never
                    ' empty here because Any was checked.
                    Dim objKeyword As Keyword = objKeywords.LastOrDefault
                    If objKeyword IsNot Nothing AndAlso objKeyword.KeywordValue IsNot Nothing Then
                        strResult = objKeyword.KeywordValue
                        ' The Txt tags are stripped by plain string replacement, not by XML
                        ' parsing, so any other markup in the value stays in the result.
                        strResult = strResult.Replace("<Txt>", "")
                        strResult = strResult.Replace("</Txt>", "")
                    End If
                End If

                'return
                Return strResult

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting last suffix", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        Public Shared Function IdentifierIsInUse(ByVal strConnectionUrl As String, ByVal strCawsNotation As String, ByVal strIdentifierText As String, ByVal bTestTypeOnly As Boolean) As Boolean

            Try
                ' Stays False when nothing matches, and it also stays False for an empty result
                ' set.
                Dim bResult As Boolean = False
                Dim objKeywords As ObjectQuery(Of Keyword)
                ' Both queries below run against this context and are enumerated before it is
                ' disposed.
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'update based how much of the UID the caller wants us to compare
                    If bTestTypeOnly Then

                        'get a handle on all entries with the supplied caws 
                        objKeywords = objcontext.Keywords.Where("it.KeywordType = @type AND it.Excluded = false AND it.QUAVOVEXKeywordID = @notation",
                                                                        New ObjectParameter("type", Keyword.eKeywordType.Text),
                                                                        New ObjectParameter("notation", strCawsNotation & "_U_Tpe")).
                                                                        OrderBy("it.KeywordValue")

                    Else

                        'get a handle all entries that could potentially conflict with the supplied identifier text
                        objKeywords = objcontext.Keywords.Where("it.KeywordType = @type AND it.Excluded = false AND it.QUAVOVEXKeywordID LIKE @notation AND it.IsIdentifier = @isID",
                                                                        New ObjectParameter("type", Keyword.eKeywordType.Text),
                                                                        New ObjectParameter("notation", strCawsNotation & "%"),
                                                                        New ObjectParameter("isID", True)).
                                                                        OrderBy("it.KeywordValue")

                    End If


                    'get the PN keyword value of the last suffix
                    For Each objKeyword As Keyword In objKeywords
                        ' A Nothing value is skipped. A value that is not well-formed XML makes
                        ' Parse throw, and that aborts the whole check through the wrapper below.
                        If objKeyword.KeywordValue IsNot Nothing Then
                            Dim objKeywordXml As XElement = XElement.Parse(objKeyword.KeywordValue)
                            ' XElement.Value joins all descendant text, and the comparison is
                            ' exact and case-sensitive, so "Ab" and "ab" count as different
                            ' identifiers.
                            If objKeywordXml.Value = strIdentifierText Then
                                bResult = True
                                ' Stops at the first match, so the ordering has no effect on the
                                ' result.
                                Exit For
                            End If
                        End If
                    Next

                End Using

                'return
                Return bResult

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error checking whether identifier is in use", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' No Try here, so connection errors reach the caller unwrapped, unlike the other methods
        ''' in this file.
        ''' </summary>
        Public Shared Function HasSystems(ByVal strConnectionUrl As String) As Boolean

            'does this specification already have addenda types?
            Dim bHasEntities As Boolean = False
            Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' Any becomes an existence query, so no entity rows are loaded.
                bHasEntities = objcontext.Entities.Where("it.[Type] = @type AND it.Excluded = false",
                           New ObjectParameter("type", Entity.TYPE_SYSTEM)).Any
            End Using

            'return
            Return bHasEntities
        End Function

        Public Shared Function GetNextSortOrder(ByVal strConnectionUrl As String, ByVal strCawsNotation As String) As Integer
            Try
                ' Stays 0 when no entity has the notation, so the first entity under a new
                ' notation gets sort order 0.
                Dim intOrder As Integer = 0
                Dim objEntities As ObjectQuery(Of Entity)
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'get a handle all entries with the supplied entity notation
                    objEntities = objcontext.Entities.Where("it.PrimaryClassificationItem.Notation = @notation",
                                                                    New ObjectParameter("notation", strCawsNotation))

                    'get next sort order
                    If objEntities.Any Then
                        ' Max plus one: sort orders 0, 3 and 7 give 8. Gaps are not reused.
                        intOrder = objEntities.Max(Function(e As Entity) e.SortOrder)
                        intOrder += 1
                    End If

                End Using

                'return
                Return intOrder

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting next sort order", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' get sort key for selected entity ONLY.. by spider entity
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <param name="objParentSystem"></param>
        ''' <param name="objEntity"></param>
        ''' <returns>sort key for  entity in spider sorted list</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSortKeyForEntity(ByVal objContext As emSpecification, ByVal objParentSystem As Guid, ByVal objEntity As Guid) As String
            ' A default KeyValuePair has a Nothing key, which stands for "not found".
            Dim objFound As New KeyValuePair(Of String, Entity)
            Dim objVisited As New Dictionary(Of Guid, Entity)

            ' The walk starts from the parent system with an empty key, a level of 1 and a fresh
            ' visited dictionary.
            SpiderForEntitySortKey(objContext, objParentSystem, objEntity, objFound, objVisited, "", 1)
            If objFound.Key IsNot Nothing Then
                Return objFound.Key
            End If
            ' An empty string is returned when the walk did not set a key.
            Return String.Empty
        End Function

#End Region

#Region "Count Entites by classification"

        Public Shared Function CountEntityByType(ByVal strConnectionUrl As String, ByVal intType As Integer) As Integer

            Try
                Dim intCount As Integer
                Using objcontext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Excluded entities are not counted, unlike GetEntityByType, which returns
                    ' them.
                    intCount = objcontext.Entities.Where("it.Type = @type AND it.Excluded = False",
                           New ObjectParameter("type", intType)).Count
                End Using

                Return intCount

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entity by type", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

#End Region

#Region "Clone Methods"

        ''' <summary>
        ''' Creates a new entity from an existing one in the caller's context: it copies scalar
        ''' fields, optionally gives it a new title, suffix or child classification item, clones
        ''' every keyword tree with its links, copies source-document links and, for systems,
        ''' parent-system links, and then saves the context itself. The new entity is returned.
        ''' </summary>
        Public Shared Function CloneEntity(ByVal objContext As emSpecification, ByVal EntityID As Guid, ByVal intSortOrder As Integer, ByVal strNewClauseNumber As String, ByVal strSuffix As String, ByVal strNewTitle As String,
                                            ByVal bCheckOut As Boolean) As Entity

            ' Set only when the clone is a system, and passed to every CloneKeyword call.
            Dim objParentSystemID As Guid? = Nothing

            Try

                'clone entity
                Dim objOldEntity As Entity = objContext.Entities.Where("it.EntityID = @id",
                       New ObjectParameter("id", EntityID)).
                                    Include("Keywords.ParentKeyword").
                                    Include("PrimaryClassificationItem").
                                    Single

                ' Each clone gets a new GUID; fields not listed below keep whatever CreateEntity
                ' sets.
                Dim objNewEntity As Entity = Entity.CreateEntity(Guid.NewGuid)
                With objNewEntity
                    .AnnotationText = objOldEntity.AnnotationText
                    .BodyXml = objOldEntity.BodyXml

                    ' Checkout time and user are copied only when asked for. Machine and lock
                    ' count are never copied.
                    If bCheckOut = True Then
                        .CheckedOutTime = objOldEntity.CheckedOutTime
                        .CheckedOutUserId = objOldEntity.CheckedOutUserId
                    End If

                    .CreatedDate = objOldEntity.CreatedDate
                    .CreatedUserID = objOldEntity.CreatedUserID
                    .GuidanceID = objOldEntity.GuidanceID
                    .IdentifierTextValue = objOldEntity.IdentifierTextValue

                    .IfcEntityID = objOldEntity.IfcEntityID
                    .IfcGUID = objOldEntity.IfcGUID

                    .IfcIdentifierName = objOldEntity.IfcIdentifierName
                    .IfcIdentifierValue = objOldEntity.IfcIdentifierValue
                    .IsClassificationVisible = objOldEntity.IsClassificationVisible
                    ' Preliminary entities always become user clauses; all other types keep the
                    ' source flag.
                    If objOldEntity.Type = DorvaBex.Entity.enumEntityType.Preliminary Then
                        .IsUserClause = True
                    Else
                        .IsUserClause = objOldEntity.IsUserClause
                    End If
                    .IsHeading = objOldEntity.IsHeading
                    .LastModifiedQUAVOVEXAuthorID = objOldEntity.LastModifiedQUAVOVEXAuthorID
                    .LastModifiedQUAVOVEXEditorID = objOldEntity.LastModifiedQUAVOVEXEditorID
                    .LinkedClauseID = objOldEntity.LinkedClauseID
                    .QUAVOVEXPlusID = objOldEntity.QUAVOVEXPlusID
                    .QUAVOVEXPublicationLabel = objOldEntity.QUAVOVEXPublicationLabel
                    .PreviousClauseID = objOldEntity.PreviousClauseID
                    .SortOrder = intSortOrder
                    .SourceEntityID = objOldEntity.SourceEntityID
                    .OfficeMasterID = objOldEntity.OfficeMasterID

                    'optional suffix
                    If Not String.IsNullOrEmpty(strSuffix) Then
                        .Suffix = strSuffix
                    End If

                    ' optional new title
                    If Not String.IsNullOrEmpty(strNewTitle) Then
                        .Title = strNewTitle
                    Else
                        .Title = objOldEntity.Title
                    End If

                    .Type = objOldEntity.Type

                    'new clause number
                    If String.IsNullOrEmpty(strNewClauseNumber) Then
                        .PrimaryClassificationItem = objOldEntity.PrimaryClassificationItem
                        .ClassificationItems.Add(.PrimaryClassificationItem)
                    Else
                        Dim objOldParentItem As ClassificationItem
                        Dim objNewChildClassificationItem As ClassificationItem
                        'find the duplicates parent
                        If objOldEntity.PrimaryClassificationItem.ParentClassificationItemReference.IsLoaded = False Then objOldEntity.PrimaryClassificationItem.ParentClassificationItemReference.Load()
                        ' The source's classification item must have a parent, because its
                        ' Notation prefixes the new one; Nothing here throws inside the Try.
                        objOldParentItem = objOldEntity.PrimaryClassificationItem.ParentClassificationItem

                        'Create a new child classification item, and add to DB
                        objNewChildClassificationItem = ClassificationItem.CreateClassificationItem(Guid.NewGuid)
                        With objNewChildClassificationItem
                            .CheckedOutDate = objOldEntity.PrimaryClassificationItem.CheckedOutDate
                            .CheckedOutMachine = objOldEntity.PrimaryClassificationItem.CheckedOutMachine
                            .CheckedOutUserID = objOldEntity.PrimaryClassificationItem.CheckedOutUserID
                            .Type = objOldEntity.PrimaryClassificationItem.Type
                            ' The parent notation and the clause number are joined with an
                            ' underscore: parent "F10" and clause "25" give "F10_25", which
                            ' becomes both Notation and GuidanceID.
                            Dim strNotation = (objOldParentItem.Notation & "_" & strNewClauseNumber)
                            .GuidanceID = strNotation
                            .Notation = strNotation
                            .ParentClassificationItem = objOldParentItem
                        End With

                        'link system the new entity to CI & save
                        .PrimaryClassificationItem = objNewChildClassificationItem
                        .ClassificationItems.Add(objNewChildClassificationItem)
                    End If

                    'if we are cloning a system then its keywords belong to the new system
                    If .Type = Entity.TYPE_SYSTEM Then
                        objParentSystemID = .EntityID
                    End If

                End With

                'add to connection
                objContext.AddToEntities(objNewEntity)

                'clone keywords
                For Each objKeyword As Keyword In objOldEntity.Keywords.ToList
                    ' Only top-level keywords start a clone; CloneKeyword recurses into child
                    ' keywords, so each keyword in a tree is cloned once. ToList snapshots the
                    ' collection because cloning adds keywords to the context while the loop runs.
                    If objKeyword.ParentKeyword Is Nothing Then CloneKeyword(objContext, objKeyword, objNewEntity, Nothing, objParentSystemID)
                Next

                'clone linked source documents
                If objOldEntity.LinkEntityToSourceDocuments.IsLoaded = False Then objOldEntity.LinkEntityToSourceDocuments.Load()
                For Each objOldLink In objOldEntity.LinkEntityToSourceDocuments
                    If objOldLink.SourceDocumentReference.IsLoaded = False Then objOldLink.SourceDocumentReference.Load()
                    ' The new link is built from the new entity's ID and the old link's source ID,
                    ' so both entities point at the same source document.
                    Dim objNewLink As LinkEntityToSourceDocument = LinkEntityToSourceDocument.CreateLinkEntityToSourceDocument(objNewEntity.EntityID, objOldLink.SourceID)
                    objNewEntity.LinkEntityToSourceDocuments.Add(objNewLink)
                Next

                'if we are cloning a system then we need to update the LinkEntityToParentSystems with
                'any new system we want to deploy to (needed when we add an entity from another system)
                If objNewEntity.Type = Entity.TYPE_SYSTEM Then
                    ' This query reads the stored rows only, so parent-system links added earlier
                    ' in this context but not yet saved are not copied.
                    Dim lstLinkEntityToParentSystems As List(Of LinkEntityToParentSystem) = (From eps In objContext.LinkEntityToParentSystems
                                        Where eps.SystemID.Equals(EntityID)
                                        Select eps).ToList()
                    Dim objNewSystemID As Guid = objNewEntity.EntityID
                    For Each objLinkEntityToParentSystem In lstLinkEntityToParentSystems
                        ' Each copied row gets the new system ID, keeps the entity ID, and is
                        ' never excluded, whatever the original row held.
                        objContext.LinkEntityToParentSystems.AddObject(
                            New LinkEntityToParentSystem With {
                                .SystemID = objNewSystemID,
                                .EntityID = objLinkEntityToParentSystem.EntityID,
                                .IsExcluded = False
                            })
                    Next
                Else
                    QUAVOVEXLogging.Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, "clsEntityRepository.CloneEntity: we've not updated the LinkEntityToParentSystems table bcause we're not cloneing a system")
                End If

                'save changes
                objContext.SaveChanges()

                ' Returned after the save, so its GUID and child rows are already stored.
                Return objNewEntity

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting object map for project scope document", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        Public Shared Function CloneEntity(ByVal objContext As emSpecification, ByVal EntityID As Guid, ByVal intSortOrder As Integer, ByVal bCheckOut As Boolean) As Entity
            'call other version of  clone method with empty clause number, suffix and new title params..
            Try
                ' Passes empty values, so the clone shares the source's classification item, takes
                ' the source title and keeps the default suffix.
                Return CloneEntity(objContext, EntityID, intSortOrder, String.Empty, String.Empty, "", bCheckOut)
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                ' Throw without an operand rethrows the same exception, already wrapped by the
                ' overload above.
                Throw 'just rethrow
            End Try

        End Function
        ''' <summary>
        ''' Copies one keyword onto the given parent entity and parent keyword, adds it to the
        ''' context, clones its outgoing links so they point at the same child entities, and
        ''' recurses into its child keywords. Every copy in the tree stays attached to the same
        ''' parent entity.
        ''' </summary>
        Private Shared Function CloneKeyword(ByVal objContext As emSpecification, ByVal objKeyword As Keyword, ByVal objParentEntity As Entity, ByVal objParentKeyword As Keyword, ByVal objParentSystemID As Guid?) As Keyword
            ' A fresh GUID for every keyword copy, so keyword IDs are never shared between source
            ' and clone.
            Dim objNewKeyword As Keyword = Keyword.CreateKeyword(Guid.NewGuid)
            With objNewKeyword
                .Constraint = objKeyword.Constraint
                .DateValue = objKeyword.DateValue
                .GuidanceID = objKeyword.GuidanceID
                .HasSVals = objKeyword.HasSVals
                .IsEditableByDefault = objKeyword.IsEditableByDefault
                .Status01 = objKeyword.Status01
                .Status02 = objKeyword.Status02
                .Status03 = objKeyword.Status03
                .Status04 = objKeyword.Status04
                .Status05 = objKeyword.Status05
                .Excluded = objKeyword.Excluded
                .KeywordName = objKeyword.KeywordName
                .KeywordType = objKeyword.KeywordType
                ' GetValueOrDefault turns a Nothing type into 0. Text keywords are cloned without
                ' their value, so their XML text starts empty on the copy.
                If objKeyword.KeywordType.GetValueOrDefault <> Keyword.eKeywordType.Text Then
                    .KeywordValue = objKeyword.KeywordValue
                End If
                .LastModifiedDate = objKeyword.LastModifiedDate
                .LastModifiedQUAVOVEXAuthorID = objKeyword.LastModifiedQUAVOVEXAuthorID
                .LastModifiedQUAVOVEXEditorID = objKeyword.LastModifiedQUAVOVEXEditorID
                .LastModifiedUserID = objKeyword.LastModifiedUserID
                .QUAVOVEXKeywordID = objKeyword.QUAVOVEXKeywordID
                .NumericValue = objKeyword.NumericValue
                .SelectionMode = objKeyword.SelectionMode
                .SortOrder = objKeyword.SortOrder
                .IsComponent = objKeyword.IsComponent
                .SourceKeywordID = objKeyword.SourceKeywordID
                .OfficeMasterID = objKeyword.OfficeMasterID
                ' The parent entity is shared by every keyword in the tree; only the parent
                ' keyword changes from level to level.
                .Entity = objParentEntity
                .ParentKeyword = objParentKeyword
            End With

            ' Added before the links are created, so the new keyword is already tracked when links
            ' reference it.
            objContext.AddToKeywords(objNewKeyword)


            'clone all link keywords to entities
            If objKeyword.LinkKeywordToEntities.IsLoaded = False Then objKeyword.LinkKeywordToEntities.Load()
            If objKeyword.LinkKeywordToEntities.Any Then

                'get all child entities
                For Each objOldLink In objKeyword.LinkKeywordToEntities

                    'clone link
                    Dim objLink As LinkKeywordToEntity = LinkKeywordToEntity.CreateLinkKeywordToEntity(objNewKeyword.KeywordID, objOldLink.ChildEntityID)
                    ' A copied link is never excluded, even when the original link was.
                    objLink.Excluded = False
                    objLink.Keyword = objNewKeyword
                    objLink.Entity = objOldLink.Entity
                    objLink.SortOrder = objOldLink.SortOrder
                    objNewKeyword.LinkKeywordToEntities.Add(objLink)

                    'get entity
                    If objLink.EntityReference.IsLoaded = False Then objLink.EntityReference.Load()
                    ' Loads the classification item of the linked child as well, so it is
                    ' available in the context after cloning.
                    If objLink.Entity.PrimaryClassificationItemReference.IsLoaded = False Then objLink.Entity.PrimaryClassificationItemReference.Load()
                Next
            End If

            'clone all child keywords
            If objKeyword.ChildKeywords.IsLoaded = False Then objKeyword.ChildKeywords.Load()
            For Each objOldKeyword In objKeyword.ChildKeywords

                'clone keyword
                Dim objNewChildKeyword As Keyword = CloneKeyword(objContext, objOldKeyword, objParentEntity, objNewKeyword, objParentSystemID)
            Next


            Return objNewKeyword
        End Function

#End Region

#Region "Assocation Methods"

        ''' <summary>
        ''' Adds or removes one link between an entity and a classification item in its own context
        ''' and saves it. Either ID missing makes First throw, and nothing is saved.
        ''' </summary>
        Public Shared Sub AssociateEntityWithClassificationItem(ByVal strConnectionURL As String, ByVal objParentEntityID As Guid, ByVal objChildClassificationItemID As Guid, ByVal bRemoveAssociation As Boolean)

            Dim objClassificationItem As ClassificationItem
            Dim objEntity As Entity
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)

                    'get entities
                    objEntity = objContext.Entities.Where("it.EntityID = @id",
                            New ObjectParameter("id", objParentEntityID)).Include("ClassificationItems").First

                    objClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id",
                                            New ObjectParameter("id", objChildClassificationItemID)).First

                    'vinculate
                    If bRemoveAssociation = False Then
                        ' The association is only written by the save below.
                        objEntity.ClassificationItems.Add(objClassificationItem)
                    Else
                        objEntity.ClassificationItems.Remove(objClassificationItem)
                    End If

                    'save changes
                    objContext.SaveChanges(strConnectionURL, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                ' The catch picks the message from the requested operation; both branches wrap in
                ' the same way.
                If bRemoveAssociation = False Then
                    Dim objException As LorviVanException = New LorviVanException("Error associating classification item with entity", ex)
                    If objException.IsLostConnection = False Then
                        Throw objException
                    Else
                        Throw New LorviVanLostConnectionException("Lost Connection", ex)
                    End If
                Else
                    Dim objException As LorviVanException = New LorviVanException("Error disassociating classification item with entity", ex)
                    If objException.IsLostConnection = False Then
                        Throw objException
                    Else
                        Throw New LorviVanLostConnectionException("Lost Connection", ex)
                    End If
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Same as the single version for many pairs, each with Key as the entity ID and Value as
        ''' the classification item ID. All pairs share one context and one save, so an error on any
        ''' pair leaves every pair unsaved.
        ''' </summary>
        Public Shared Sub AssociateRangeOfEntitiesWithClassificationItems(ByVal strConnectionURL As String, ByVal objGuidMappings() As KeyValuePair(Of Guid, Guid), ByVal bRemoveAssociation As Boolean)

            Try
                Dim objClassificationItem As ClassificationItem
                Dim objEntity As Entity
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)
                    ' An entity that appears in several pairs is looked up again each time; the
                    ' context returns the same tracked instance.
                    For Each objGuidMapping In objGuidMappings

                        'get entities
                        objEntity = objContext.Entities.Where("it.EntityID = @id",
                                New ObjectParameter("id", objGuidMapping.Key)).Include("ClassificationItems").First

                        objClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id",
                                                New ObjectParameter("id", objGuidMapping.Value)).First

                        'vinculate
                        If bRemoveAssociation = False Then
                            objEntity.ClassificationItems.Add(objClassificationItem)
                        Else
                            objEntity.ClassificationItems.Remove(objClassificationItem)
                        End If
                    Next

                    'save changes
                    objContext.SaveChanges(strConnectionURL, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                If bRemoveAssociation = False Then
                    Dim objException As LorviVanException = New LorviVanException("Error associating range of classification item with entity", ex)
                    If objException.IsLostConnection = False Then
                        Throw objException
                    Else
                        Throw New LorviVanLostConnectionException("Lost Connection", ex)
                    End If
                Else
                    Dim objException As LorviVanException = New LorviVanException("Error disassociating range of classification item with entity", ex)
                    If objException.IsLostConnection = False Then
                        Throw objException
                    Else
                        Throw New LorviVanLostConnectionException("Lost Connection", ex)
                    End If
                End If

            End Try
        End Sub

        Public Shared Function GetChildEntitiesForClassificationItemID(ByVal strConnectionUrl As String, ByVal objClassificationItemID As Guid) As List(Of Entity)

            Try

                Dim objEntities As List(Of Entity)
                Dim objClassificationItem As ClassificationItem
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when the classification item does not exist. The entities come
                    ' through the included association, tracked by a context that is disposed
                    ' before returning.
                    objClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id",
                           New ObjectParameter("id", objClassificationItemID)).Include("LinkEntityToClassificationItem").First
                    objEntities = objClassificationItem.LinkEntityToClassificationItem.ToList
                End Using

                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by parent classification item id", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        Public Shared Function GetParentEntityForChildKeywordID(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid) As Entity

            Try

                Dim objKeyword As Keyword
                Dim objEntity As Entity
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws for an unknown keyword ID; a keyword with no owning entity
                    ' returns Nothing.
                    objKeyword = objContext.Keywords.Where("it.KeywordID = @id",
                           New ObjectParameter("id", objKeywordID)).Include("Entity").First
                    objEntity = objKeyword.Entity
                End Using

                Return objEntity

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entity by child keyword id", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Adds or removes one link between an entity and a report and saves it, following the same
        ''' pattern as the classification-item association.
        ''' </summary>
        Public Shared Sub AssociateEntityWithReport(ByVal strConnectionURL As String, ByVal objParentEntityID As Guid, ByVal objChildReportID As Guid, ByVal bRemoveAssociation As Boolean)

            Dim objReport As Report
            Dim objEntity As Entity
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)

                    'get entities
                    objEntity = objContext.Entities.Where("it.EntityID = @id",
                            New ObjectParameter("id", objParentEntityID)).Include("Reports").First

                    ' First throws when the report ID is unknown, so nothing is saved.
                    objReport = objContext.Reports.Where("it.ReportID = @id",
                                            New ObjectParameter("id", objChildReportID)).First

                    'vinculate
                    If bRemoveAssociation = False Then
                        objEntity.Reports.Add(objReport)
                    Else
                        objEntity.Reports.Remove(objReport)
                    End If

                    'save changes
                    objContext.SaveChanges(strConnectionURL, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                If bRemoveAssociation = False Then
                    Dim objException As LorviVanException = New LorviVanException("Error associating entity with report", ex)
                    If objException.IsLostConnection = False Then
                        Throw objException
                    Else
                        Throw New LorviVanLostConnectionException("Lost Connection", ex)
                    End If
                Else
                    Dim objException As LorviVanException = New LorviVanException("Error disassociating entity with report", ex)
                    If objException.IsLostConnection = False Then
                        Throw objException
                    Else
                        Throw New LorviVanLostConnectionException("Lost Connection", ex)
                    End If
                End If

            End Try
        End Sub

        Public Shared Function GetChildEntitiesForReportID(ByVal strConnectionUrl As String, ByVal objReportID As Guid) As List(Of Entity)

            Try

                Dim objEntities As List(Of Entity)
                Dim objReport As Report
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws for an unknown report. The included entities are the report's
                    ' associated entities.
                    objReport = objContext.Reports.Where("it.ReportID = @id",
                           New ObjectParameter("id", objReportID)).Include("Entities").First
                    objEntities = objReport.Entities.ToList
                End Using

                Return objEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by parent report id", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns the distinct entities behind a schedule's non-excluded links, in link order,
        ''' each with its classification item and that item's classification loaded.
        ''' </summary>
        Public Shared Function GetChildEntitiesForScheduleID(ByVal strConnectionUrl As String, ByVal objScheduleID As Guid) As List(Of Entity)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' The Schedule include is loaded with each link, although only the link's
                    ' entity is used below.
                    Dim objLinks As ObjectQuery(Of LinkEntityToSchedule)
                    Dim objEntities As New List(Of Entity)
                    Dim objAllEntities As New Dictionary(Of Guid, Entity)

                    'fetch all links for the schedule ID
                    objLinks = objContext.LinkEntityToSchedules.Where("it.ScheduleID = @id And it.Excluded = false",
                                                                        New ObjectParameter("id", objScheduleID)).Include("Schedule")


                    'get all children
                    For Each objLink In objLinks

                        'fetch entity
                        objLink.EntityReference.Load()

                        'get this entity
                        Dim objEntity As Entity = objLink.Entity

                        ' An entity linked more than once is kept once, at the position of its
                        ' first link.
                        If objAllEntities.ContainsKey(objEntity.EntityID) Then
                            'do nothing
                        Else
                            'remember we have processed this entity so we don't process it again
                            'for example if there are two schedules we displaying then we could get the same child entity twice
                            objEntity.PrimaryClassificationItemReference.Load()
                            ' The classification item's classification is loaded while the context
                            ' is still open, so it is available to the caller.
                            objEntity.PrimaryClassificationItem.ClassificationReference.Load()
                            objAllEntities.Add(objEntity.EntityID, objEntity)
                            objEntities.Add(objEntity)
                        End If

                    Next

                    Return objEntities

                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by parent schedule id", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns an entity's children either as a full spider walk sorted by cleaned notation
        ''' key, or as the distinct first-level entities behind its non-excluded keyword links. The
        ''' walk runs in the caller's context and loads related data as it goes.
        ''' </summary>
        Public Shared Function GetChildEntities(ByVal objContext As emSpecification, ByVal objParentEntityId As Guid, ByVal bSpiderChildren As Boolean) As List(Of Entity)

            Try

                Dim objQuery As ObjectQuery(Of Keyword)
                Dim objAllEntities As New Dictionary(Of Guid, Entity)
                Dim objEntityList As New List(Of Entity)

                'whether to spider children, or just get first level linked entities
                If bSpiderChildren Then

                    'return list od all child entities of the parent
                    Dim objAllPreFetched As New Dictionary(Of Guid, Entity)
                    Dim objSortedEntities As New SortedList(Of String, Entity)(New StringComparer)
                    ' The spider stores the parent too, so the returned list contains the parent
                    ' entity itself.
                    EntityRepository.SpiderEntity(objContext, objParentEntityId, objSortedEntities, objAllEntities, objAllPreFetched, , , , True)
                    objEntityList = objSortedEntities.Values.ToList
                Else

                    'just get top level links
                    objQuery = objContext.Keywords.Where("it.Entity.EntityID = @id", New ObjectParameter("id", objParentEntityId)).Include("LinkKeywordToEntities")

                    'get all children
                    For Each objKeyword As Keyword In objQuery
                        If objKeyword.LinkKeywordToEntities.Any = False Then Continue For
                        For Each objLink In objKeyword.LinkKeywordToEntities

                            'skip excluded links
                            If objLink.Excluded Then Continue For

                            'fetch entity
                            objLink.EntityReference.Load()

                            'get this entity
                            Dim objEntity As Entity = objLink.Entity

                            ' A child linked from several keywords is added once.
                            If objAllEntities.ContainsKey(objEntity.EntityID) Then
                                'do nothing
                            Else
                                'remember we have processed this entity so we don't process it again
                                'for example if there are two schedules we displaying then we could get the same child entity twice
                                objLink.Entity.PrimaryClassificationItemReference.Load()
                                objLink.Entity.PrimaryClassificationItem.ClassificationReference.Load()
                                ' Source-document links are also loaded here, which the spider
                                ' path does through its own loads.
                                objLink.Entity.LinkEntityToSourceDocuments.Load()
                                objAllEntities.Add(objEntity.EntityID, objEntity)
                                objEntityList.Add(objEntity)
                            End If
                        Next
                    Next
                End If

                Return objEntityList

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting child entities for " & objParentEntityId.ToString, ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns the distinct owning entities of every keyword that links to the given entity
        ''' through a non-excluded link, each with its classification item and classification
        ''' loaded.
        ''' </summary>
        Public Shared Function GetParentEntities(ByVal objContext As emSpecification, ByVal objEntityId As Guid) As List(Of Entity)

            Try

                Dim objQuery As ObjectQuery(Of LinkKeywordToEntity)
                Dim objAllEntities As New Dictionary(Of Guid, Entity)
                Dim objEntityList As New List(Of Entity)

                'return list of all parent entities of the supplied entity ID
                objQuery = objContext.LinkKeywordToEntities.Where("it.ChildEntityID = @id And it.Excluded = false",
                                        New ObjectParameter("id", objEntityId)).Include("Keyword")

                'get all children
                For Each objLink In objQuery

                    'fetch entity
                    objLink.Keyword.EntityReference.Load()

                    'get this entity
                    Dim objEntity As Entity = objLink.Keyword.Entity
                    ' A keyword with no owning entity is skipped.
                    If objEntity Is Nothing Then Continue For
                    ' Parents reached through several keywords are added once.
                    If objAllEntities.ContainsKey(objEntity.EntityID) Then
                        'do nothing
                    Else
                        'remember we have processed this entity so we don't process it again
                        'for example if there are two schedules we displaying then we could get the same child entity twice
                        objEntity.PrimaryClassificationItemReference.Load()
                        objEntity.PrimaryClassificationItem.ClassificationReference.Load()
                        objAllEntities.Add(objEntity.EntityID, objEntity)
                        objEntityList.Add(objEntity)
                    End If
                Next

                Return objEntityList

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting parent entities for " & objEntityId.ToString, ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Walks upward from an entity through its parents and collects every system above it. A
        ''' system parent is recorded and not walked further, while a non-system parent is walked
        ''' upward in turn. For example, if E is linked from non-system A and A is linked from
        ''' system S, then S is recorded and A is walked.
        ''' </summary>
        Public Shared Sub GetParentSystemIDs(ByVal objContext As emSpecification, ByVal objEntityId As Guid, ByRef objParentSystems As Dictionary(Of Guid, Entity), ByRef objEntitiesParsed As Dictionary(Of Guid, Entity))

            ' Only non-excluded links count, because GetParentEntities filters them.
            Dim lstParentEntities As List(Of Entity) = GetParentEntities(objContext, objEntityId)
            For Each objParentEntity As Entity In lstParentEntities

                'skip parent entities we have already parsed
                If objEntitiesParsed.ContainsKey(objParentEntity.EntityID) Then Continue For
                objEntitiesParsed.Add(objParentEntity.EntityID, objParentEntity)

                'if parent entity is a system not yet logged then log it, else get parent entities for parent systems
                If objParentEntity.Type = Entity.TYPE_SYSTEM AndAlso objParentSystems.ContainsKey(objParentEntity.EntityID) = False Then

                    'log parent system
                    objParentSystems.Add(objParentEntity.EntityID, objParentEntity)
                Else

                    'get parent entities for parent systems
                    GetParentSystemIDs(objContext, objParentEntity.EntityID, objParentSystems, objEntitiesParsed)
                End If
            Next

        End Sub


        ''' <summary>
        ''' Lists every entity that is checked out itself or owns a checked-out keyword. Each entity
        ''' appears once; the entities are tracked by a context that is disposed before returning.
        ''' </summary>
        Public Shared Function GetAllLockedEntities(ByVal strConnectionUrl As String) As List(Of Entity)
            Dim lstEntities As New List(Of Entity)

            Try

                'using the supplied connection context
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'look for all entities with entries in the checked out field (CheckedOutUserId value is not blank or null)
                    lstEntities = (From e In objContext.Entities Where Not String.IsNullOrEmpty(e.CheckedOutUserId)).ToList

                    'look for all keywords with entries in the checked out field (CheckedOutUserId value is not blank or null) ...
                    '...and current logged on user as it may either be the user trying to check out and this is contested or there ...
                    '...is scope for stuff to be out of the current spec but only readable as the user is not permissioned to see it
                    'the keywords are not the entites they are attached to, so fetch their entities
                    Dim lstContestedEntities As List(Of Entity) = (From g In objContext.Keywords Where Not String.IsNullOrEmpty(g.CheckedOutUserId) Select g.Entity).ToList

                    'for each of the found entities parented to keywords
                    For Each objFoundEntity As Entity In lstContestedEntities
                        ' Skips keywords that have no owning entity.
                        If objFoundEntity Is Nothing Then Continue For

                        'for each of the entities already fetched by entities
                        Dim lockedByEntityQuery = From e In lstEntities Where e.EntityID = objFoundEntity.EntityID

                        'if the current found entity is already in the entity list then we don't need to add it again
                        If lockedByEntityQuery.Any Then
                            'do nothing
                        Else
                            'but if it's not in the list then add to main list
                            lstEntities.Add(objFoundEntity)
                        End If

                    Next

                End Using

                Return lstEntities

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error GetAllLockedEntities " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error GetAllLockedEntities", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Sets the last-validated date on an entity in the caller's context, and also
        ''' LastOMValidatedDate when OfficeMasterID is Nothing or Guid.Empty. Nothing is saved; an
        ''' unknown ID changes nothing.
        ''' </summary>
        Public Shared Sub UpdateLastValidatedDate(ByVal objContext As emSpecification, ByVal objEntityID As Guid, ByVal dteLastValidatedDate As DateTime)
            Try
                QUAVOVEXLogging.Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Updating last validated against QUAVOVEX or OM date for """ & objEntityID.ToString)

                ' PreserveChanges keeps edits the caller already made to the tracked entity
                ' instead of overwriting them with stored values.
                Dim objEntity As Entity = objContext.Entities.Where("it.EntityID = @id",
                                 New ObjectParameter("id", objEntityID)).
                                 Execute(MergeOption.PreserveChanges).FirstOrDefault
                If objEntity IsNot Nothing Then

                    With objEntity
                        .LastQUAVOVEXValidatedDate = dteLastValidatedDate
                        'If OfficeMaster GUID is either empty or null then update omv date too
                        If .OfficeMasterID.GetValueOrDefault = Guid.Empty Then
                            .LastOMValidatedDate = dteLastValidatedDate
                        End If
                    End With
                    objContext.ApplyCurrentValues("Entities", objEntity)
                End If

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error UpdateLastValidatedDate " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error UpdateLastValidatedDate", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Returns the office master IDs of all non-excluded entities that have one, without
        ''' removing duplicates: two entities sharing an ID give two entries.
        ''' </summary>
        Public Shared Function GetAllEntityOfficeMasterIDsInSpec(ByVal strConnectionUrl As String) As List(Of Guid)
            Dim lstEntityOMGuids As New List(Of Guid)

            Try

                'using the supplied connection context
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'look for all non excluded entities with an office master ID
                    Dim lstEntityOMGuidNullableGuids As List(Of Guid?) = (From e In objContext.Entities Where e.Excluded = False And e.OfficeMasterID <> Guid.Empty Select e.OfficeMasterID).ToList

                    'now sanitise
                    lstEntityOMGuids = lstEntityOMGuidNullableGuids.Where(Function(e) e <> Guid.Empty).Select(Function(e) CType(e, Guid)).ToList

                End Using

                Return lstEntityOMGuids

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error getting entities by ranges of IDs", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Makes each entity's stored parent-system links match the system ID list supplied for it.
        ''' Links to systems no longer listed are deleted after the entity's checkout is released,
        ''' and listed systems without a link get a new link. Everything except the checkout release
        ''' is saved once at the end.
        ''' </summary>
        Public Shared Sub SyncLinkEntityToParentSystem(ByVal strConnectionURL As String, ByVal objEntsToSync As Dictionary(Of Guid, List(Of Guid)), ByVal strCheckoutName As String)
            Try
                Dim lstUsed As New List(Of Entity)

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)
                    For Each entid As Guid In objEntsToSync.Keys
                        ' The caller's list is changed in place: systems already linked are
                        ' removed from it, so after the call it holds only the systems that got
                        ' new links.
                        Dim lstSystemids As List(Of Guid) = objEntsToSync(entid)
                        Dim lstStoredLinks As List(Of LinkEntityToParentSystem) = (From s In objContext.LinkEntityToParentSystems
                                                                                   Where s.EntityID = entid
                                                                                   Select s).
                                                                                   ToList()
                        'find and remove system to entity links not used
                        For Each objUsed As LinkEntityToParentSystem In lstStoredLinks
                            ' Kept links consume their system ID here, so only missing systems
                            ' remain for the adding loop below.
                            If lstSystemids.Contains(objUsed.SystemID) Then
                                'remove from remaining 
                                lstSystemids.Remove(objUsed.SystemID)
                            Else
                                'original should be removed remove as it no longer referenced
                                'as well as its linked keywords
                                UnCheckoutEntities(strConnectionURL, (From t In objContext.Entities
                                                                      Where t.EntityID = entid
                                                                      Select t).ToList(), strCheckoutName, Environment.MachineName)
                                ' Deleted in this context and written only by the final save.
                                objContext.DeleteObject(objUsed)

                            End If
                        Next

                        'offering up to be added should add and save any newly added links (any remaining in and system ID needed arrays)
                        For Each objSystemAdded As Guid In lstSystemids
                            ' Each new link is not excluded and uses the entity ID from the
                            ' dictionary key.
                            objContext.LinkEntityToParentSystems.AddObject(
                                New LinkEntityToParentSystem With {
                                    .EntityID = entid,
                                    .SystemID = objSystemAdded,
                                    .IsExcluded = False
                                })
                        Next


                    Next

                    'save changes
                    objContext.SaveChanges(strConnectionURL, True) '---> WAIT UNTIL FILE IS AVAILABLE

                End Using
            Catch ex As Exception
                ' A failure anywhere leaves the link changes unsaved, apart from any checkout
                ' releases that were already saved.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error SyncLinkEntityToParentSystem " & ex.Message)
                Dim objException As LorviVanException = New LorviVanException("Error SyncLinkEntityToParentSystem", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

#End Region

    End Class
End Namespace
