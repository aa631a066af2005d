' Walks an entity's keyword links to collect every reachable entity, finds entities and entity IDs
' for a notation by merging the in-memory cache with the database, and manages the "type" suffix
' keyword that tells apart entities sharing a notation. The suffix methods all fetch the keyword
' through GetLatestTypeKeyword, change its value, status or identifier flag, and then call its
' Update with editor IDs and a save type. SetSuffix and RetypeEntity set the identifier flag only
' when GetIdentifierKeyword finds no first-level identifier. The deprecated suggestion path takes
' the highest suffix from the database, the multiplayer check-in data and the cache, ranked by
' CompareSuffix. ChangeEntityType replaces an entity in the cache with an instance of another
' subclass, filled by CloneEntity, when the last underscore part of its notation changes.
Imports System.IO
Imports DorvaBex.Factories
Imports DorvaBex.Repositories
Imports System.Text.RegularExpressions
Imports QUAVOVEXSpecificationUpdater
Imports QUAVOVEXSpecificationUtil
Imports QUAVOVEXSpecificationUtil.Utility
Imports QUAVOVEXSpecificationUpdater.Interfaces
Imports QUAVOVEXLogging
Imports QUAVOVEXMultiplayerManager

Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable, IHasUserGuidance

#Region "Spael Methods"

    ''' <summary>
    ''' Depth-first pre-order walk. objAllEntities is the visited set keyed by EntityID and
    ''' objEntities keeps visit order; the same two collections are shared by every recursive call,
    ''' so each entity is recorded once, with a parent always ahead of its children.
    ''' </summary>
    Public Sub SpiderEntity(ByVal objEntity As Entity, ByRef objEntities As List(Of Entity), ByRef objAllEntities As Dictionary(Of Guid, Entity), Optional ByVal intRecursionNumber As Integer = 0, Optional ByVal intLLevel As Integer = 0, Optional ByVal bSpiderChildren As Boolean = True)

        ' An entity already visited stops the walk here, which also ends any cycle in the keyword
        ' links.
        If objAllEntities.ContainsKey(objEntity.EntityID) Then
            Return
        End If

        ' The root call has depth 0 and a call at depth 10 returns at once, so at most ten levels,
        ' the root included, are collected.
        If (intRecursionNumber > 9) Then
            Return
        End If

        'If not in Office Master editor, refresh from DB unless checked out on this machine by this user
        If Not ParentSpec.IsOfficeMasterEditor Then
            ' A Nothing item means the multiplayer manager holds no checkout for this entity. In
            ' that case, or when the checkout belongs to another user or another machine, the
            ' entity is reloaded through the cache accessor; otherwise the local copy is kept.
            Dim objItem As ICheckoutItem = ParentSpec.MultiplayerManager.GetItem(objEntity.EntityID)

            If objItem Is Nothing Then
                ParentSpec.CacheAccessor.LoadEntityIntoCache(objEntity, False, False, False)
            Else
                If Not (objItem.MachineName = Environment.MachineName AndAlso objItem.User = UserUtility.LoggedInUserID) Then
                    ParentSpec.CacheAccessor.LoadEntityIntoCache(objEntity, False, False, False)
                End If
            End If
        End If

        ' The entity is recorded after the possible reload and before its children are visited.
        If Not objAllEntities.ContainsKey(objEntity.EntityID) Then
            objAllEntities.Add(objEntity.EntityID, objEntity)
            objEntities.Add(objEntity)
        End If

        ' Keywords are visited in SortOrder, and so are each keyword's child links, so objEntities
        ' lists children in that combined sort order beneath their parent.
        If bSpiderChildren Then
            'Sort keywords by sort order
            Dim kwords = From kw In objEntity.GetAllKeywords() Order By kw.SortOrder

            For Each objKeyword As Keyword In kwords
                'Sort KeywordLink children by sortorder
                Dim kwlinkchildren = From kwl In objKeyword.GetChildEntityLinks() Order By kwl.SortOrder

                If kwlinkchildren.Any Then
                    For Each objChildEntityLink As KeywordLinkInfo In kwlinkchildren
                        ' Each child goes one level deeper and gets the same shared collections
                        ' and the same bSpiderChildren flag.
                        SpiderEntity(objChildEntityLink.ChildEntity, objEntities, objAllEntities, intRecursionNumber + 1, intLLevel + 1, bSpiderChildren)
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks only in the cache of spec.ParentSpec, with no database query, and returns Nothing when
    ''' no cached entity has the ID.
    ''' </summary>
    Public Shared Function GetEntityByID(ByVal spec As Specification, ByVal entityId As Guid) As Entity

        Dim ent As Entity = spec.ParentSpec.CacheAccessor.Read(Of Entity)().Where(Function(e) e.EntityID = entityId).Select(Function(e) e).FirstOrDefault()

        Return (ent)

    End Function


    ''' <summary>
    ''' Returns cached and database entities whose Notation is in notationCollection, sorted by
    ''' notation, then SortOrder, then EntityID; the list is empty when nothing matches.
    ''' </summary>
    Public Shared Function GetEntitiesByNotations(ByVal objSpec As Specification, ByVal notationCollection As List(Of String)) As List(Of Entity)
        Try

            Dim entities As New List(Of Entity)
            Dim cachedEntities As New List(Of Entity)

            'first look for any cached entities in the cache accessor that match the notations
            entities = (From cE In objSpec.CacheAccessor.Read(Of Entity)()
                        From n In notationCollection
                        Where cE.Notation = n
                        Select cE).ToList

            'now look in the  db for entities that match the notations
            Using connection = ConnectionFactory.GetIDBConnection(objSpec.URL)
                connection.Open()

                Using entRepository As New EntityRepository(objSpec, connection)
                    ' Despite its name, cachedEntities receives the database results here.
                    cachedEntities = entRepository.GetByNotations(notationCollection.ToArray).ToList
                End Using

                connection.Close()
            End Using

            ' Union drops duplicates under Entity's equality, and the filter keeps only entities
            ' whose Notation is exactly one of the requested notations.
            Dim entityCollection = (From e In entities.Union(cachedEntities)
                       Where notationCollection.Contains(e.Notation)).ToList

            If entityCollection.Any Then

                entityCollection = entityCollection.OrderBy(Function(e) e.Notation).ThenBy(Function(e) e.SortOrder).ThenBy(Function(e) e.EntityID).ToList

            End If

            Return entityCollection

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' A supplied connection is used as given, with no Open or Close in this method; without one, a
    ''' connection is opened from spec.URL and closed after the query.
    ''' </summary>
    Public Shared Function GetEntityIdsByNotation(ByVal spec As Specification, ByVal notation As String, Optional ByVal objConnection As IDbConnection = Nothing) As List(Of Guid)

        Dim entityIDs As New List(Of Guid)

        ' Cached parent-system link rows for this notation; their IsExcluded flags decide which
        ' database IDs survive.
        Dim parentSystems = (From psl In spec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)()
                            Where (psl.EntityNotation = notation)
                            Select psl).ToList()

        Dim cachedEntityIDs As New List(Of Guid)
        Dim dbEntityIDs As New List(Of Guid)

        If objConnection IsNot Nothing Then

            Using entRepo As New EntityRepository(spec, objConnection)
                dbEntityIDs = entRepo.GetEntityIdsByNotation(notation).ToList
            End Using

        Else
            Using connection = ConnectionFactory.GetIDBConnection(spec.URL)
                connection.Open()

                Using entRepo As New EntityRepository(spec, connection)
                    dbEntityIDs = entRepo.GetEntityIdsByNotation(notation).ToList
                End Using

                connection.Close()
            End Using
        End If

        Dim dbEntityIDsNotInCache = dbEntityIDs.Except(parentSystems.Select(Function(ps) ps.EntityID)).ToList
        ' Keeps the database IDs that have no non-excluded cached link. Example: database {A, B,
        ' C}, with cached links A not excluded and B excluded, gives {B, C}.
        Dim inCacheEntityIDsToExclude = dbEntityIDs.Except(parentSystems.Where(Function(ps) Not ps.IsExcluded).Select(Function(ps) ps.EntityID)).ToList
        ' Adds the IDs of cached excluded links, whether or not the database returned them; in the
        ' example the result stays {B, C}.
        entityIDs = parentSystems.Where(Function(ps) ps.IsExcluded).Select(Function(ps) ps.EntityID).Union(inCacheEntityIDsToExclude).ToList

        ' The multiplayer manager's items for this notation with CheckoutAction.None are added to
        ' the result whatever their exclusion state.
        Dim allCheckedOutEntityIDs As List(Of Guid) = (From checkoutItem In spec.MultiplayerManager.GetItemsByNotation(notation, CheckoutAction.None)
                                                       Select checkoutItem.ID).ToList

        Dim allEntityIDs As List(Of Guid) = entityIDs.Union(allCheckedOutEntityIDs).ToList

        Return allEntityIDs

    End Function


    ''' <summary>
    ''' Acts only when the latest type keyword is not already Excluded, so a second call does
    ''' nothing. It excludes the keyword, sets its value to "A", clears its identifier flag, and
    ''' then sets the entity's Suffix to "type A" before updating the entity itself.
    ''' </summary>
    Public Sub ResetSuffix(editorIds As List(Of Guid), saveType As SaveListItemType)
        Dim currentSuffix As Keyword = GetLatestTypeKeyword()

        If currentSuffix.KeywordStatus <> Keyword.KeywordStatuses.Excluded Then
            'set keyword value to type A
            currentSuffix.KeywordValue = String.Concat("<Txt>", "A", "</Txt>")
            currentSuffix.KeywordStatus = Keyword.KeywordStatuses.Excluded
            currentSuffix.IsIdentifier = False
            currentSuffix.Update(False, False, False, editorIds, saveType)

            'Update entity suffix so secondary edit notifications are generated
            Suffix = "type A"
            Update(editorIds, saveType)
        End If


    End Sub

    ''' <summary>
    ''' Does nothing when the entity has no latest type keyword. Otherwise the given clause's suffix
    ''' is first made visible, and the value is written both to the keyword and to Suffix; for
    ''' example, suffix "B" gives "&lt;Txt&gt;B&lt;/Txt&gt;" and "type B", which
    ''' TypeIdentifierFromSuffix reads back as "B". The keyword's status is not changed.
    ''' </summary>
    Public Sub SetSuffix(existingClause As Entity, suffix As String, exisingInBinaryFile As Boolean, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor, Optional ByVal editorIds As List(Of Guid) = Nothing)

        Dim currentSuffix As Keyword = GetLatestTypeKeyword()

        If Not (currentSuffix Is Nothing) Then

            If Not (existingClause Is Nothing) Then
                MakeSuffixVisible(existingClause, saveQueueItemType, editorIds, False)
            End If

            currentSuffix.KeywordValue = String.Format("<Txt>{0}</Txt>", suffix)

            'Update entity suffix so secondary edit notifications are generated
            Me.Suffix = String.Format("type {0}", suffix)

            Dim latestTypeKeyword = GetIdentifierKeyword()
            ' The identifier flag is set only when no first-level keyword carries it yet, so an
            ' existing identifier keeps it.
            If latestTypeKeyword Is Nothing Then
                currentSuffix.IsIdentifier = True
            End If

            ' The two-argument Update is used only for an existing clause not found in the binary
            ' file; every other case takes the overload with three False flags.
            If existingClause IsNot Nothing AndAlso Not exisingInBinaryFile Then
                currentSuffix.Update(editorIds, saveQueueItemType)
            Else
                currentSuffix.Update(False, False, False, editorIds, saveQueueItemType)

            End If


        End If

    End Sub

    ''' <summary>
    ''' When no editor IDs are given, the parent-system IDs found by spidering the entity are used.
    ''' Nothing happens if the latest type keyword is already Visible.
    ''' </summary>
    Public Shared Sub MakeSuffixVisible(entity As Entity, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor, Optional ByVal editorIds As List(Of Guid) = Nothing, Optional supressNotification As Boolean = False)

        If editorIds Is Nothing Then
            editorIds = entity.GetParentSystemIDsSpidered().ToList
        End If

        ' Each Benchmarker Create is paired with an End that uses the same label, which brackets
        ' the timed call.
        Benchmarker.BenchMark.Create("MakeSuffixVisible-GetIdentifierDBKeyword", String.Empty)
        Dim currentSuffix As Keyword = entity.GetLatestTypeKeyword()
        Benchmarker.BenchMark.End("MakeSuffixVisible-GetIdentifierDBKeyword", String.Empty)

        If currentSuffix.KeywordStatus <> Keyword.KeywordStatuses.Visible Then
            currentSuffix.KeywordStatus = Keyword.KeywordStatuses.Visible

            ' A keyword not present in the cache under its key is marked provisional and added to
            ' the cache before Update runs.
            If entity.ParentSpec.CacheAccessor.Read(Of Keyword)(currentSuffix.EntityKey) Is Nothing Then
                currentSuffix.MarkAsProvisional()
                entity.ParentSpec.CacheAccessor.Add(Of Keyword)(currentSuffix.EntityKey, currentSuffix, True)
            End If

            Benchmarker.BenchMark.Create("MakeSuffixVisible-RaiseNotification", String.Empty)
            ' supressNotification is passed through as the first flag; the third flag is True
            ' here, unlike the other Update calls in this region.
            currentSuffix.Update(supressNotification, False, True, editorIds, saveQueueItemType)
            Benchmarker.BenchMark.End("MakeSuffixVisible-RaiseNotification", String.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Returns the first first-level keyword, in the order GetFirstLevelKeywords yields them, that
    ''' has IsIdentifier set, or Nothing. Deeper keywords are not searched.
    ''' </summary>
    Public Function GetIdentifierKeyword() As Keyword
        Dim latestTypeIdentifier As Keyword = Nothing

        Dim firstLevelKeywords = GetFirstLevelKeywords()

        For Each firstLevelKeyword As Keyword In firstLevelKeywords
            If firstLevelKeyword.IsIdentifier Then
                latestTypeIdentifier = firstLevelKeyword
                Exit For
            End If
        Next

        Return latestTypeIdentifier
    End Function


    ''' <summary>
    ''' Suggests the assignment of that which shall follow the _Type suffix for the Office Master Updater.
    ''' </summary>
    ''' <returns>The Type In A to ZZZ,.. Order</returns>
    <Obsolete("Deprecated in v1.5.0")>
    Public Function SuggestNextTypeIdentifierValue(Optional ByVal strLastSuffixOverride As String = "") As String
        ' Starts from the highest known suffix; when AddToBinary returns a checkout item, its
        ' TypeIdentifier is returned instead.
        Dim sNextType = GetLastSuffix()

        Dim aGuid As Guid
        Dim coI As ICheckoutItem = AddToBinary(aGuid, sNextType, Nothing)
        If Not coI Is Nothing Then
            sNextType = coI.TypeIdentifier
        End If

        Return sNextType
    End Function

    ''' <summary>
    ''' Gets the last suffix used, comparing the database, the check-in file of the multiplayer manager and the cache.
    ''' </summary>
    <Obsolete("Deprecated in v1.5.0")>
    Public Function GetLastSuffix() As String
        ' Starts empty and is raised, one source after another, to any higher suffix under
        ' CompareSuffix, so the result is the highest of the database, check-in and cache values,
        ' or empty when none has one.
        Dim existingTypeNumber As String = ""
        Dim dbKeyword As Keyword

        Using sqlConnection = ConnectionFactory.GetIDBConnection(ParentSpec.URL)
            sqlConnection.Open()

            Using kwRepository As New KeywordRepository(Me.ParentSpec, sqlConnection)
                Dim existingKeywords = kwRepository.GetUniversalTypeKeywordsForNotation(Me.Notation)
                ' CompareSuffix("Z", x) > 0 keeps values ranked below Z, plus empty or null
                ' values: "Y" (25) stays, while "Z" (26) and "AA" (27) do not. Of those kept, the
                ' last one by SortOrder, then text, is taken.
                dbKeyword = (From K In existingKeywords
                                        Where (CompareSuffix("Z", K.KeywordValueInnerText) > 0)
                                            Order By K.SortOrder,
                                                K.KeywordValueInnerText
                                                ).LastOrDefault
            End Using
            sqlConnection.Close()
        End Using

        ' A database keyword with no value counts as suffix "A".
        If Not dbKeyword Is Nothing Then
            If dbKeyword.KeywordValue IsNot Nothing Then
                existingTypeNumber = dbKeyword.KeywordValueInnerText
            Else
                'Handle the case when a brand new entity is consuming the A suffix for the very first time
                existingTypeNumber = "A"
            End If
        End If

        'Catches updates from the check-in file of the Multiplayer Manager
        Dim coI = ParentSpec.MultiplayerManager.CreateCheckoutItem(EntityID, Notation)
        Dim checkInTypeNumber As String = ParentSpec.MultiplayerManager.GetLastTypeIndentifier(coI)
        ' An empty check-in value makes CompareSuffix return 1, so it never replaces the current
        ' value; any non-empty value beats an empty current value, which ranks 0.
        If (CompareSuffix(existingTypeNumber, checkInTypeNumber) < 0) Then
            existingTypeNumber = checkInTypeNumber
        End If

        'Catches or overrides updates from the Cache Accessor
        Dim coEntities = From kw In ParentSpec.CacheAccessor.Read(Of Keyword)
              Where kw.Notation = Me.Notation + "_U_Tpe"
        ' The candidate is the last one by SortOrder and then text, not necessarily the highest
        ' suffix; it is used only if CompareSuffix ranks it above the current value.
        Dim cachedKeyword = (From K In coEntities
                            Order By K.SortOrder,
                                K.KeywordValueInnerText
                                    ).LastOrDefault()

        If Not cachedKeyword Is Nothing Then
            Dim cachedTypeNumber As String = cachedKeyword.KeywordValueInnerText
            If Not cachedTypeNumber Is Nothing AndAlso _
               (CompareSuffix(existingTypeNumber, cachedTypeNumber) < 0) Then
                existingTypeNumber = cachedTypeNumber
            End If
        End If

        Return existingTypeNumber

    End Function

    ''' <summary>
    ''' This is the complimentary method for non existent Type entries in the database.
    ''' </summary>
    <Obsolete("Deprecated in v1.5.0")>
    Public Shared Function CompareSuffix(ByVal suffixA As String, ByVal suffixB As String) As Integer

        ' If previous is null Then first one wins!
        If String.IsNullOrEmpty(suffixB) = True Then
            ' An empty or null second suffix always loses, even when the first suffix is also
            ' empty.
            Return 1
        End If

        Dim intSave As Integer = 0
        Dim i As Integer

        ' Each suffix is read as a base-26 number with no zero digit, case-insensitive: A=1, Z=26,
        ' AA=27, AB=1*26+2=28. Each character counts by its code offset from 'A', so only A to Z
        ' map to 1 to 26.
        Dim char1 = suffixA.ToUpperInvariant.ToCharArray
        For i = 0 To char1.Length - 1
            intSave = intSave * 26
            intSave += (Convert.ToInt32(char1(i)) - Convert.ToInt32("A"c)) + 1
        Next i

        Dim CompareTo As Integer = 0

        Dim char2 = suffixB.ToUpperInvariant.ToCharArray
        For i = 0 To char2.Length - 1
            CompareTo = CompareTo * 26
            CompareTo += (Convert.ToInt32(char2(i)) - Convert.ToInt32("A"c)) + 1
        Next i

        ' Returns the sign of the comparison: positive when suffixA ranks higher, 0 when equal,
        ' negative when lower. For example, ("Z", "AA") gives 26 against 27, so negative.
        Return intSave.CompareTo(CompareTo)

    End Function

    ''' <summary>
    ''' Returns the Boolean result as the string "True" or "False", from whether the database has
    ''' any universal type keyword for the notation.
    ''' </summary>
    Public Shared Function HasExistingTypes(ByVal spec As Specification, ByVal notation As String) As String

        Dim returnValue As Boolean = False

        Using connection = ConnectionFactory.GetIDBConnection(spec.URL)
            connection.Open()

            Using kwRepository As New KeywordRepository(spec, connection)
                Dim existingKeywords As IEnumerable(Of Keyword) = kwRepository.GetUniversalTypeKeywordsForNotation(notation)
                If (existingKeywords.Any) Then
                    returnValue = True
                End If
            End Using

            connection.Close()
        End Using

        Return CStr(returnValue)

    End Function

    Public ReadOnly Property TypeIdentifierFromSuffix() As String
        Get
            Dim thisSuffix As String = Me.Suffix
            ' Returns empty for a blank suffix; otherwise the last space-separated word, so "type
            ' B" gives "B". The "type " check ignores case.
            If String.IsNullOrWhiteSpace(thisSuffix) Then
                Return String.Empty
            ElseIf thisSuffix.ToLower.Contains("type ") Then
                Return thisSuffix.Split(New Char() {" "c}).LastOrDefault
            Else
                ' Only suffixes without "type " are trimmed before splitting; for example, " C "
                ' gives "C".
                thisSuffix = thisSuffix.Trim()
                Return thisSuffix.Split(New Char() {" "c}).LastOrDefault
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike MakeSuffixVisible, this sets Visible unconditionally, does no cache check, and always
    ''' calls Update. The identifier flag is set only when no first-level identifier exists.
    ''' </summary>
    Public Sub RetypeEntity(ByVal editorIds As List(Of Guid), Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)

        Dim currentSuffix As Keyword = Me.GetLatestTypeKeyword
        currentSuffix.KeywordStatus = Keyword.KeywordStatuses.Visible

        Dim latestTypeIdentifier As Keyword = Me.GetIdentifierKeyword
        If latestTypeIdentifier Is Nothing Then
            currentSuffix.IsIdentifier = True
        End If
        currentSuffix.Update(editorIds, saveQueueItemType)

    End Sub

    ''' <summary>
    ''' Returns True when any related identifier keyword's value, parsed as XML, has text equal to
    ''' strIdentifierText; for example, "&lt;Txt&gt;B&lt;/Txt&gt;" matches "B". Keywords with no
    ''' value are skipped, and a parse failure is rethrown wrapped with the original as its inner
    ''' exception.
    ''' </summary>
    Public Function IdentifierIsInUse(ByVal strNotation As String, ByVal strIdentifierText As String, ByVal bTestTypeOnly As Boolean) As Boolean

        Try

            Dim kwCurrentIdentifiers = Me.GetRelatedIdentifierKeywords()

            For Each kCheck In kwCurrentIdentifiers
                If kCheck.KeywordValue IsNot Nothing Then
                    Dim el As XElement = XElement.Parse(kCheck.KeywordValue)
                    If el.Value = strIdentifierText Then
                        Return True
                    End If
                End If
            Next

            Return False

        Catch ex As Exception
            Throw New Exception("Error checking whether identifier is in use", ex)
        End Try

    End Function


    ''' <summary>
    ''' Changes teh type of the existing entity dependent on the supplied notation.  
    ''' </summary>
    Public Shared Function ChangeEntityType(ByVal specification As Specification,
                                                   ByVal existingEntity As Entity,
                                                   ByVal notation As String) As Boolean
        Dim typeMatches As Boolean
        Dim newEntityNotation As Boolean = False
        Dim newEntityType As Integer

        ' Only the part after the last underscore is compared; for example, "AB_10" against
        ' "AB_20" compares "10" with "20" and does not match.
        typeMatches = (notation.Split("_"c).Last = existingEntity.Notation.Split("_"c).Last)

        If (Not typeMatches) Then

            newEntityType = UpdateTypeBasedOnNewNumber(notation)

            ' A Preliminary entity, or one already of the target type, is left alone, and False is
            ' returned.
            If existingEntity.Type <> newEntityType AndAlso existingEntity.Type <> Entity.enumEntityType.Preliminary Then

                'create new entity with existing data
                Dim newEntity As Entity = Nothing
                ' Only the seven listed types get a replacement instance; any other type leaves
                ' newEntity as Nothing, and False is returned.
                Select Case newEntityType

                    Case Entity.enumEntityType.SystemOutline
                        newEntity = New SystemEntity()
                    Case Entity.enumEntityType.SystemPerformance
                        newEntity = New SystemPerformanceEntity()
                    Case Entity.enumEntityType.Product
                        newEntity = New ManufacturerProductEntity()
                    Case Entity.enumEntityType.Fabrication
                        newEntity = New FabricationEntity()
                    Case Entity.enumEntityType.Execution
                        newEntity = New ExecutionEntity()
                    Case Entity.enumEntityType.SystemCompletion
                        newEntity = New SystemCompletionEntity()
                    Case Entity.enumEntityType.FacilitiesManagement
                        newEntity = New FacilitiesManagementEntity()
                    Case Else
                        'not handled

                End Select

                'replace the entity in the cache/savequeue with clone of original data
                If Not (newEntity Is Nothing) Then

                    CloneEntity(existingEntity, newEntity)

                    ' A dirty original is cleaned, marked not dirty and discarded from the save
                    ' list under its key, so the old instance's pending changes are dropped in
                    ' favour of the clone.
                    If existingEntity.IsDirty Then
                        existingEntity.Clean()
                        existingEntity.IsDirty = False
                        specification.SaveListManager.Discard(existingEntity.GetEntityKey())
                    End If

                    ' The clone is added under its own entity key and committed, then read back.
                    ' True is returned only when the cached entity under that key has the new
                    ' type.
                    specification.CacheAccessor.Add(Of Entity)(newEntity.GetEntityKey(), newEntity, True)
                    specification.CacheAccessor.Commit()

                    Dim entityCreatedInCache As Entity = specification.CacheAccessor.Read(Of Entity)(newEntity.GetEntityKey())

                    If entityCreatedInCache IsNot Nothing AndAlso entityCreatedInCache.Type = newEntity.Type Then

                        newEntityNotation = True

                    End If

                End If

            End If


        End If

        Return newEntityNotation

    End Function

    ''' <summary>
    ''' Copies the listed properties one by one from source onto destination. Property-change
    ''' notifications are suppressed for the whole copy and re-enabled at the end, so the copy
    ''' raises none of them. The destination reference itself is never reassigned.
    ''' </summary>
    Private Shared Sub CloneEntity(ByVal source As Entity, ByRef destination As Entity)
        destination.SuppressPropertyChanged = True

        destination.EntityID = source.EntityID
        destination.PrimaryClassificationItemID = source.PrimaryClassificationItemID
        destination.Suffix = source.Suffix
        destination.IsClassificationVisible = source.IsClassificationVisible
        destination.QUAVOVEXPlusID = source.QUAVOVEXPlusID
        destination.Title = source.Title
        destination.BodyXml = source.BodyXml
        destination.IdentifierTextValue = source.IdentifierTextValue
        destination.IfcEntityID = source.IfcEntityID
        destination.IfcGUID = source.IfcGUID
        destination.IfcIdentifierName = source.IfcIdentifierName
        destination.IfcIdentifierValue = source.IfcIdentifierValue

        destination.GuidanceID = source.GuidanceID
        destination.CostGuidanceID = source.CostGuidanceID
        destination.LastModifiedQUAVOVEXAuthorID = source.LastModifiedQUAVOVEXAuthorID
        destination.LastModifiedQUAVOVEXEditorID = source.LastModifiedQUAVOVEXEditorID
        destination.CreatedUserID = source.CreatedUserID
        destination.LastModifiedUserID = source.LastModifiedUserID
        destination.BodyLastModifiedDate = source.BodyLastModifiedDate
        destination.CreatedDate = source.CreatedDate
        destination.QUAVOVEXPublicationLabel = source.QUAVOVEXPublicationLabel
        destination.PreviousClauseID = source.PreviousClauseID
        destination.LinkedClauseID = source.LinkedClauseID
        destination.AnnotationText = source.AnnotationText
        destination.SortOrder = source.SortOrder

        'checkout 
        destination.CheckedOutUserId = source.CheckedOutUserId
        destination.CheckedOutTime = source.CheckedOutTime
        destination.CheckedOutMachine = source.CheckedOutMachine
        destination.CheckedOutLockCount = source.CheckedOutLockCount

        destination.Status01 = source.Status01
        destination.Status02 = source.Status02
        destination.Status03 = source.Status03
        destination.Status04 = source.Status04
        destination.Status05 = source.Status05
        destination.Excluded = source.Excluded

        'entity base properties
        destination.PrimarySourceDocumentID = source.PrimarySourceDocumentID
        destination.SourceEntityID = source.SourceEntityID
        destination.IsHeading = source.IsHeading
        destination.IsUserClause = source.IsUserClause
        destination.OfficeMasterID = source.OfficeMasterID
        destination.IsTemporaryValidate = source.IsTemporaryValidate
        destination.ValidatePollingID = source.ValidatePollingID
        destination.CreatedDateQUAVOVEX = source.CreatedDateQUAVOVEX
        destination.LastQUAVOVEXValidatedDate = source.LastQUAVOVEXValidatedDate
        destination.LastOMValidatedDate = source.LastOMValidatedDate

        ' IsPersisted is carried over, so the new instance keeps the original's persisted state.
        destination.IsPersisted = source.IsPersisted

        'objectbase properties
        destination.ParentSpec = source.ParentSpec

        destination.SuppressPropertyChanged = False
    End Sub

#End Region

End Class
