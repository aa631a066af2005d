' Answers questions about one specification by querying objects held in its CacheAccessor:
' entities, systems, classification items, validate guidance, validate polls and validate actions.
' It also defines the specification's identity through Equals, GetHashCode and EntityKey. Most
' validate queries share one rule for an outstanding action: its Complete flag is False or
' Nothing, and it does not belong to the poll ID returned by
' GetIncompleteValidatePollingIDOrEmpty. Optional filters by source type, parent system, item,
' contract or service level are then applied. A validate run starts its polls with
' SetValidatePollingFlagStarted, adds the updated objects, and finishes with
' SetValidatePollingFlagComplete on the same poll dictionary, as
' UpdateTemporaryOfficeMasterSpecWithValidateFlags does.
Imports DorvaBex.ValidateDownloadHelper
Imports DorvaBex.Extensions
Imports DorvaBex.ValidateFlag
Imports System.Linq
Imports System.Data
Imports DorvaBex.Factories
Imports DorvaBex.Caching
Imports DorvaBex.Restrictions
Imports QUAVOVEXSpecificationUtil.Zip
Imports System.Data.SQLite
Imports DorvaBex.SpecDateHelper
Imports System.Xml.Linq

Partial Public Class Specification
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable

#Region "Constructor"
#End Region

#Region "Data Table Calls"

#End Region

#Region "Conversion Methods"
#End Region

#Region "ORDERing methods"

#End Region

#Region "Save Methods"

#End Region

#Region "Delete Methods"
#End Region

#Region "Get Methods"

    ''' <summary>
    ''' Returns True as soon as one entity with this notation is not excluded. An empty list, or a
    ''' list where every entity is excluded, gives False.
    ''' </summary>
    Public Function AnyClausesInJob(ByVal strCawsNotation As String) As Boolean
        Dim lstEntities As List(Of Entity)
        Dim bResult As Boolean = False
        lstEntities = Nothing
        lstEntities = GetEntitiesByCawsNotation(strCawsNotation)
        For Each objEntity As Entity In lstEntities
            If Not objEntity.Excluded Then
                bResult = True
                Exit For
            End If
        Next
        Return bResult
    End Function

    ''' <summary>
    ''' Counts the cached systems that are not excluded. Any exception is logged, and 0 is returned,
    ''' so a failed read looks the same as a specification with no systems.
    ''' </summary>
    Public Function GetSystemCount() As Integer
        Dim intCount As Integer = 0
        Try
            intCount = Me.CacheAccessor.Read(Of SystemEntity)().Where(Function(objSystem) Not objSystem.Excluded).Count()
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, ex.Message)
        End Try
        Return intCount
    End Function

    ''' <summary>
    ''' Counts the cached classification items flagged as work sections. On error it logs and
    ''' returns 0, as GetSystemCount does.
    ''' </summary>
    Public Function GetWorkSectionCount() As Integer
        Dim intCount As Integer = 0
        Try
            intCount = Me.CacheAccessor.Read(Of ClassificationItem)().Where(Function(objItem) objItem.IsWorkSection).Count()
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, ex.Message)
        End Try
        Return intCount
    End Function

    ''' <summary>
    ''' Resolves each ID with GetEntityByID and keeps the order of the input. IDs that resolve to
    ''' Nothing are skipped, and an ID given twice yields the entity twice. Exceptions are rethrown
    ''' unchanged.
    ''' </summary>
    Public Function GetEntitiesByEntityIDs(ByVal lstEntityIDs As List(Of Guid)) As List(Of Entity)
        Dim lstEntities As List(Of Entity)
        Dim objEntity As Entity
        Try
            lstEntities = New List(Of Entity)
            For Each objEntityID As Guid In lstEntityIDs
                objEntity = GetEntityByID(objEntityID)
                If objEntity IsNot Nothing Then lstEntities.Add(objEntity)
            Next
            Return lstEntities
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Caching"

    Public Sub UpdateCacheWithValidate()
        ' The connection is opened on this specification's URL and handed to the cache already
        ' open. The Using block disposes it even if the cache update throws; Close is reached only
        ' on success.
        Using objConnection As IDbConnection = ConnectionFactory.GetIDBConnection(URL)
            objConnection.Open()
            Me.CacheAccessor.UpdateCacheWithValidate(objConnection)
            objConnection.Close()
        End Using
    End Sub

#End Region

#Region "DefinedTerm"
#End Region

#Region "Document Reference"
#End Region

#Region "Clause Reference"

#End Region

#Region "Attachments"
#End Region

#Region "System Images"
#End Region

#Region "Entity Links"
#End Region

#Region "Schedule Of"
#End Region

#Region "SystemType"

#End Region

#Region "Entity Note"
#End Region

#Region "LibraryResource"

#End Region

#Region "Classifications"

#Region "Accessors"

    Public Function GetEntitiesByClassificationItemNotation(ByVal notation As String) As List(Of Entity)
        ' String.Equals is ordinal and case-sensitive, so "A10" does not match "a10". A Nothing
        ' notation matches entities whose notation is also Nothing.
        Dim lstEntities As List(Of Entity) = Me.CacheAccessor.Read(Of Entity)().Where(Function(objEntity) String.Equals(objEntity.ClassificationItemNotation, notation)).OrderBy(Function(objEntity) objEntity.Notation).ToList()
        Return lstEntities
    End Function

    Public Function GetSectionsByClassficationItemNotation(ByVal notation As String) As List(Of ClassificationItem)
        ' Matches classification items whose own Notation equals the argument, sorted by Title, so
        ' several items sharing a notation are all returned.
        Dim lstItems As List(Of ClassificationItem) = Me.CacheAccessor.Read(Of ClassificationItem)().Where(Function(objItem) String.Equals(objItem.Notation, notation)).OrderBy(Function(objItem) objItem.Title).ToList()
        Return lstItems
    End Function

#End Region

#Region "Methods for ClassificationEntityLinks"

#End Region

#End Region

#Region "StylePresets"

#End Region

#Region "QUAVOVEX Sentences"

#End Region

#Region "RelatedSectionHypertextLink"

#End Region

#Region "OutputFilterSymbol"

#End Region

#Region "CheckOutable"


#End Region

#Region "DocumentSetup"
#End Region

#Region "Document Properties"

#End Region

#Region "Users Defaults"

#End Region

#Region "SpecificationDefaults"

#End Region

#Region "Save DocumentProperties State"


#End Region

#Region "Unique ID"

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim objSpec As Specification
        ' Objects of another runtime type defer to the base equality. Objects of the same type are
        ' equal only when both ID and URL match, with URL compared ordinally and case-sensitively.
        If obj Is Nothing Then
            Return False
        ElseIf obj.GetType() <> Me.GetType() Then
            Return MyBase.Equals(obj)
        Else
            objSpec = CType(obj, Specification)
            ' VB's And is not short-circuiting, so the URL comparison runs even when the IDs
            ' differ. The result is the same as with AndAlso.
            Return Object.Equals(ID, objSpec.ID) And String.Equals(URL, objSpec.URL)
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Equal ID and URL give equal hashes, which keeps GetHashCode consistent with the
        ' same-type branch of Equals. URL must not be Nothing here, or the call throws.
        Return ID.GetHashCode() Xor URL.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The runtime type name is part of the hashed text, so a specification with ID X
            ' hashes "Specification|X". Objects of different types that share an ID therefore get
            ' different keys.
            Dim strKey As String = Me.GetType().Name & "|" & ID.ToString()
            Return strKey.GetHashCode()
        End Get
    End Property

#End Region

#Region "De-Normalized entity cache"

#End Region

#Region "ShrinkSpec"

#End Region

#Region "Undo"

#End Region

#Region "Filters"

#Region "ClassificationFilterID"

#End Region

#Region "ClassificationFilterAndLink"

#End Region

#End Region

#Region "ClauseConfiguration"

#End Region

#Region "AccessMap"

#End Region

#Region "Symbol Delete Details"
#End Region

#Region "Validate"

    ''' <summary>
    ''' Uses the most recently modified completed poll for this server. If there is none, or its
    ''' date is MinValue, the specification's creation date is returned instead.
    ''' </summary>
    Public Function GetLastSuccessfulPollDate(ByVal strServerID As String) As DateTime
        Dim dtLastPoll As DateTime?
        Try
            ' Only complete polls for this server count, and Complete = Nothing counts as
            ' incomplete. Nothing dates sort after real dates in a descending order, so a Nothing
            ' date is picked only when every matching poll lacks one.
            dtLastPoll = Me.CacheAccessor.Read(Of ValidatePolling)().Where(Function(objPoll) objPoll.ServerID = strServerID AndAlso objPoll.Complete.GetValueOrDefault()).OrderByDescending(Function(objPoll) objPoll.LastModifiedDate).Select(Function(objPoll) objPoll.LastModifiedDate).FirstOrDefault()
            If Not dtLastPoll.HasValue Then
                dtLastPoll = DateCreated
            ElseIf dtLastPoll = DateTime.MinValue Then
                dtLastPoll = DateCreated
            End If
            ' If DateCreated were itself Nothing, GetValueOrDefault would return
            ' DateTime.MinValue.
            Return dtLastPoll.GetValueOrDefault()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function HasOutstandingValidateActions(Optional ByVal enmSourceType As OutstandingValidateSummary.SourceType = OutstandingValidateSummary.SourceType.NotSet) As Boolean
        ' The incomplete poll ID is read once, before the query, rather than inside the lambda for
        ' every action.
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        Dim bResult As Boolean
        ' NotSet means any source type counts. Otherwise the enum's integer value is compared with
        ' each action's SourceType.
        If enmSourceType = OutstandingValidateSummary.SourceType.NotSet Then
            bResult = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID)).Any()
        Else
            Dim intSourceType As Integer = Convert.ToInt32(enmSourceType)
            bResult = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso objAction.SourceType = intSourceType).Any()
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' ParentSystemID is nullable, and a Nothing parent never equals the given ID, so actions
    ''' without a parent system are never counted here.
    ''' </summary>
    Public Function SystemHasOutstandingValidateActions(ByVal objSystemID As Guid) As Boolean
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        Return Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso objAction.ParentSystemID.Equals(objSystemID)).Any()
    End Function

    Public Function GetSystemOrPrelimIDsWithOutstandingValidateActions() As List(Of Guid)
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        ' Distinct runs before the Nothing values are dropped, so each parent ID appears once. The
        ' order follows the cache enumeration.
        Dim lstParentIDs As List(Of Guid?) = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID)).Select(Function(objAction) objAction.ParentSystemID).Distinct().ToList()
        Return lstParentIDs.Where(Function(objParentID) objParentID.HasValue).Select(Function(objParentID) objParentID.Value).ToList()
    End Function

    ''' <summary>
    ''' A contract of 0 means no contract filter, and any outstanding action under the prelim work
    ''' section counts. With a contract, actions whose flag type is not 24 count at once.
    ''' Flag-type-24 actions count only when their AdditionalInfo XML lists that contract.
    ''' </summary>
    Public Function PrelimWorksectionHasOutstandingValidateActions(ByVal objPrelimWorksectionID As Guid, Optional ByVal intCurrentContract As Integer = 0) As Boolean
        Dim bResult As Boolean = False
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        Dim lstActions As List(Of ValidateAction)
        Dim xeAdditionalInfo As XElement
        Dim intContract As Integer
        Try
            If intCurrentContract = 0 Then
                bResult = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso objAction.ParentSystemID.Equals(objPrelimWorksectionID)).Any()
            Else
                lstActions = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso objAction.ParentSystemID.Equals(objPrelimWorksectionID)).ToList()
                For Each objAction As ValidateAction In lstActions
                    ' If ValidateFlagType is Nothing, the comparison yields Nothing and If takes
                    ' the Else branch. Such an action is therefore counted as outstanding for any
                    ' contract.
                    If objAction.ValidateGuidanceLink.ValidateFlagType = 24 Then
                        ' A type-24 action without AdditionalInfo is skipped. Malformed XML makes
                        ' XElement.Parse throw, and the Catch rethrows it.
                        If String.IsNullOrEmpty(objAction.AdditionalInfo) Then Continue For
                        xeAdditionalInfo = XElement.Parse(objAction.AdditionalInfo)
                        If xeAdditionalInfo.Elements("Contracts").FirstOrDefault() IsNot Nothing Then
                            intContract = 0
                            ' Reads Contract children of every Contracts element directly under
                            ' the root. For example, with
                            ' <Info><Contracts><Contract>3</Contract></Contracts></Info>, contract
                            ' 3 matches, while 5 or a non-numeric value does not.
                            For Each xeContract As XElement In xeAdditionalInfo.Elements("Contracts").Elements("Contract")
                                If Integer.TryParse(xeContract.Value, intContract) AndAlso intContract = intCurrentContract Then
                                    bResult = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' The inner Exit For only leaves the contract loop, so this check stops
                        ' the scan of further actions.
                        If bResult Then
                            Exit For
                        End If
                    Else
                        bResult = True
                        Exit For
                    End If
                Next
            End If
            Return bResult
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A service level of -1 means no filter. Any other value keeps only actions tied to entities
    ''' at or below that level.
    ''' </summary>
    Public Function GetOutstandingValidateActions(Optional ByVal intFilterByServiceLevel As Integer = -1) As List(Of ValidateAction)
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        Dim lstActions As List(Of ValidateAction) = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID)).ToList()
        If intFilterByServiceLevel <> -1 Then lstActions = FilterValidateActionsByServiceLevel(lstActions, intFilterByServiceLevel)
        Return lstActions
    End Function

    ''' <summary>
    ''' Each key is an item; its value True selects office master actions (source type 2) and
    ''' False the others (1). Actions on the item or whose parent system is the item match.
    ''' </summary>
    Public Function GetOutstandingValidateActions(ByVal dicItems As Dictionary(Of Guid, Boolean)) As List(Of ValidateAction)
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        ' An action matches when any dictionary entry fits it, so an empty dictionary returns an
        ' empty list. Each action is tested against every entry.
        Dim lstActions As List(Of ValidateAction) = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso dicItems.Any(Function(kvpItem) objAction.SourceType = If(kvpItem.Value, 2, 1) AndAlso (objAction.ItemID.Equals(kvpItem.Key) OrElse objAction.ParentSystemID.Equals(kvpItem.Key)))).ToList()
        Return lstActions
    End Function

    Public Function GetOutstandingValidateActions(ByVal parentSystemID As Guid) As List(Of ValidateAction)
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        ' Matches on parent system only; neither SourceType nor ItemID is checked.
        Dim lstActions As List(Of ValidateAction) = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso objAction.ParentSystemID.Equals(parentSystemID)).ToList()
        Return lstActions
    End Function

    Public Function GetOutstandingValidateActions(ByVal objItemID As Guid, ByVal bIncludeChildItemsValidateActions As Boolean, ByVal bIsBasedOnOfficeMaster As Boolean) As List(Of ValidateAction)
        Dim lstActions As List(Of ValidateAction)
        Dim intSourceType As Integer
        ' Office master based items use source type 2 and all others use 1, the same mapping as
        ' the dictionary overload.
        If bIsBasedOnOfficeMaster Then
            intSourceType = Convert.ToInt32(2)
        Else
            intSourceType = Convert.ToInt32(1)
        End If
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        ' Including child items also matches actions whose parent system is this item, so both a
        ' system's own actions and those of its children are returned.
        If bIncludeChildItemsValidateActions Then
            lstActions = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso objAction.SourceType = intSourceType AndAlso (objAction.ItemID.Equals(objItemID) OrElse objAction.ParentSystemID.Equals(objItemID))).ToList()
        Else
            lstActions = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID) AndAlso objAction.SourceType = intSourceType AndAlso objAction.ItemID.Equals(objItemID)).ToList()
        End If
        Return lstActions
    End Function

    Public Function GetOutstandingRefDocValidateActions(Optional ByVal intFilterByServiceLevel As Integer = -1) As List(Of ValidateAction)
        Try
            Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
            ' All outstanding actions are read first, and those that are not reference documents
            ' are removed. The optional service-level filter then applies to what remains.
            Dim lstActions As List(Of ValidateAction) = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID)).ToList()
            lstActions.RemoveAll(Function(objAction) Not objAction.IsReferenceDocument)
            If intFilterByServiceLevel <> -1 Then lstActions = FilterValidateActionsByServiceLevel(lstActions, intFilterByServiceLevel)
            Return lstActions
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Keeps an action when its ItemID is an entity at or below the service level, or when its
    ''' ParentSystemID is the parent of such an entity. For example, at level 2, if entity A (level
    ''' 1) has parent S, an action on entity B (level 3) under S is still kept. The filter builds a
    ''' new list and leaves the input unchanged.
    ''' </summary>
    Private Function FilterValidateActionsByServiceLevel(ByVal objValActions As List(Of ValidateAction), ByVal intFilterByServiceLevel As Integer) As List(Of ValidateAction)
        Dim lstEntities As List(Of Entity)
        Dim lstFiltered As New List(Of ValidateAction)
        lstEntities = GetAllEntities().Where(Function(objEntity) objEntity.ServiceLevel <= intFilterByServiceLevel).ToList()
        ' Entities with an empty ParentID are left out of the parent list. A Nothing
        ' ParentSystemID, read as Guid.Empty, therefore cannot match through this list.
        Dim lstParentIDs As List(Of Guid) = lstEntities.Where(Function(objEntity) objEntity.ParentID <> Guid.Empty).Select(Function(objEntity) objEntity.ParentID).Distinct().ToList()
        Dim lstEntityIDs As List(Of Guid) = lstEntities.Select(Function(objEntity) objEntity.EntityID).ToList()
        lstFiltered = objValActions.Where(Function(objAction) lstEntityIDs.Contains(objAction.ItemID.GetValueOrDefault()) OrElse lstParentIDs.Contains(objAction.ParentSystemID.GetValueOrDefault())).ToList()
        Return lstFiltered
    End Function

    Public Function AreAllValidateActionsInServiceLevel(ByVal bRefDocOnly As Boolean, ByVal intFilterByServiceLevel As Integer) As Boolean
        Dim lstFiltered As List(Of ValidateAction)
        Dim lstActions As New List(Of ValidateAction)
        If bRefDocOnly Then
            lstActions = GetOutstandingRefDocValidateActions(-1)
        Else
            lstActions = GetOutstandingValidateActions(-1)
        End If
        lstFiltered = FilterValidateActionsByServiceLevel(lstActions, intFilterByServiceLevel)
        ' Filtering only removes actions, so equal counts mean none fall outside the level. No
        ' outstanding actions at all gives True.
        Return lstFiltered.Count = lstActions.Count
    End Function

    Public Function WillAcceptAllDeleteAnyContent(ByVal bIsRefDocChangesOnly As Boolean) As Boolean
        Dim lstActions As New List(Of ValidateAction)
        If bIsRefDocChangesOnly Then
            lstActions = GetOutstandingRefDocValidateActions(-1)
        Else
            lstActions = GetOutstandingValidateActions(-1)
        End If
        For Each objAction As ValidateAction In lstActions
            ' Only actions whose guidance link has flag type 4 count. Links with a Nothing flag
            ' type are passed over, and an empty list gives False.
            If objAction.ValidateGuidanceLink.ValidateFlagType.HasValue AndAlso 4 = objAction.ValidateGuidanceLink.ValidateFlagType.Value Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub AddValidateGuidance(ByVal lstValidateGuidance As List(Of ValidateGuidance))
        Try
            ' Guidance items are added one by one as Editor items. If one fails, the items already
            ' added stay added and the exception is rethrown.
            For Each objGuidance As ValidateGuidance In lstValidateGuidance
                objGuidance.Add(False, Nothing, SaveListItemType.Editor)
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function GetValidateGuidanceByID(ByVal objValidateGuidanceID As Guid) As ValidateGuidance
        Try
            ' The cache is read by the integer key derived from the guidance type and ID, not by
            ' scanning.
            Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of ValidateGuidance)(objValidateGuidanceID)
            Return Me.CacheAccessor.Read(Of ValidateGuidance)(intKey)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetValidateGuidanceByItemID(ByVal objItemID As Guid) As ValidateGuidance()
        ' Returns every guidance record for the item; the array is empty when there is none.
        Return Me.CacheAccessor.Read(Of ValidateGuidance)().Where(Function(objGuidance) objGuidance.ItemID.Equals(objItemID)).ToArray()
    End Function

    Public Function GetLastValidateGuidanceDateBySourceID(ByVal objSourceItemID As Guid) As DateTime
        ' The most recently modified guidance for the source wins. DateTime.MinValue is returned
        ' when there is none or when its date is Nothing.
        Dim objGuidance As ValidateGuidance = Me.CacheAccessor.Read(Of ValidateGuidance)().Where(Function(objItem) objItem.SourceID.Equals(objSourceItemID)).OrderByDescending(Function(objItem) objItem.LastModifiedDate).FirstOrDefault()
        If objGuidance IsNot Nothing Then
            Return objGuidance.LastModifiedDate.GetValueOrDefault()
        Else
            Return DateTime.MinValue
        End If
    End Function

    Public Function GetValidatePollByID(ByVal objValidatePollID As Guid) As ValidatePolling
        ' Uses the same key scheme as GetValidateGuidanceByID, so the result is whatever the cache
        ' holds under that key.
        Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of ValidatePolling)(objValidatePollID)
        Return Me.CacheAccessor.Read(Of ValidatePolling)(intKey)
    End Function

    ''' <summary>
    ''' Creates two incomplete polls in a fixed order: one for the QUAVOVEX server and one for
    ''' the given server. Both are keyed by new Guids, so the dictionary cannot collide even
    ''' when strServerID is also QUAVOVEX.
    ''' </summary>
    Public Function SetValidatePollingFlagStarted(ByVal strCurrentUserID As String, ByVal strServerID As String) As Dictionary(Of Guid, String)
        Dim dicPolls As Dictionary(Of Guid, String)
        Dim objQUAVOVEXPoll As New ValidatePolling With {
            .ValidatePollingID = Guid.NewGuid(),
            .Complete = False,
            .StartedByUserID = strCurrentUserID,
            .ServerID = "QUAVOVEX",
            .ParentSpec = Me
        }
        Dim objServerPoll As New ValidatePolling With {
            .ValidatePollingID = Guid.NewGuid(),
            .Complete = False,
            .StartedByUserID = strCurrentUserID,
            .ServerID = strServerID,
            .ParentSpec = Me
        }
        ' Both polls are added as structural items, the QUAVOVEX poll first.
        objQUAVOVEXPoll.Add(False, Nothing, SaveListItemType.Structural)
        objServerPoll.Add(False, Nothing, SaveListItemType.Structural)
        dicPolls = New Dictionary(Of Guid, String)
        ' Keys are the new poll IDs and values are their server IDs; callers pass this dictionary
        ' on to the helper and to SetValidatePollingFlagComplete.
        dicPolls.Add(objQUAVOVEXPoll.ValidatePollingID, objQUAVOVEXPoll.ServerID)
        dicPolls.Add(objServerPoll.ValidatePollingID, objServerPoll.ServerID)
        Return dicPolls
    End Function

    Public Function GetOutstandingValidateSummary() As OutstandingValidateSummary
        Dim lstUpdateIDs As List(Of Guid)
        Dim lstItemIDs As IEnumerable(Of Guid?)
        Dim objSummary As New OutstandingValidateSummary()
        Dim objIncompletePollingID As Guid = GetIncompleteValidatePollingIDOrEmpty()
        ' Distinct item IDs of all outstanding actions. A Nothing ItemID is added as Guid.Empty in
        ' the loop below.
        lstItemIDs = Me.CacheAccessor.Read(Of ValidateAction)().Where(Function(objAction) Not objAction.Complete.GetValueOrDefault() AndAlso Not objAction.ValidatePollingID.Equals(objIncompletePollingID)).Select(Function(objAction) objAction.ItemID).Distinct()
        lstUpdateIDs = New List(Of Guid)
        For Each objItemID As Guid? In lstItemIDs
            lstUpdateIDs.Add(objItemID.GetValueOrDefault())
        Next
        objSummary.OutOfDateUpdateIDs = lstUpdateIDs
        ' Each flag re-reads the cache through HasOutstandingValidateActions, which applies the
        ' same outstanding rule as the list above.
        objSummary.OutOfDateWithQUAVOVEX = HasOutstandingValidateActions(OutstandingValidateSummary.SourceType.QUAVOVEX)
        objSummary.OutOfDateWithOfficeMaster = HasOutstandingValidateActions(OutstandingValidateSummary.SourceType.OfficeMaster)
        Return objSummary
    End Function

    Public Sub UpdateTemporaryOfficeMasterSpecWithValidateFlags(ByVal objOfficeMasterID As Guid, ByVal lstValidateResults As List(Of ValidateResultWrapper), ByVal strServerID As String)
        Dim dtNow As DateTime
        Dim lstUpdatedObjects As List(Of QUAVOVEXSpecObject)
        ' Opens the polls with the fixed user "OM" and server "OM-TEMP", and keeps their IDs for
        ' the completion call at the end.
        Dim dicPollIDs As Dictionary(Of Guid, String) = SetValidatePollingFlagStarted("OM", "OM-TEMP")
        Dim objHelper As New ValidateDownloadHelper(Me)
        ' DateTime.MaxValue is passed for both date arguments of BuildListOfItemsToValidate.
        Dim lstItems As List(Of ValidateItemWrapper) = objHelper.BuildListOfItemsToValidate(Me, DateTime.MaxValue, DateTime.MaxValue)
        lstUpdatedObjects = objHelper.UpdateSpecWithValidateFlagsUsingNewDataLayers(lstItems, lstValidateResults, dicPollIDs, strServerID)
        For Each objItem As QUAVOVEXSpecObject In lstUpdatedObjects
            ' Returned objects without a parent specification are attached to this one before Add,
            ' which is then called with True.
            If objItem.ParentSpec Is Nothing Then objItem.ParentSpec = Me
            objItem.Add(True, Nothing, SaveListItemType.Structural)
        Next
        ' One timestamp is used for both date arguments, so they are identical.
        dtNow = DateTime.Now
        SetValidatePollingFlagComplete(dicPollIDs, dtNow, dtNow)
    End Sub

    Public Function ValidateGuidanceExists(ByVal objValidateGuidanceID As Guid) As Boolean
        ' Any exception during the key lookup returns False, so a failed read cannot be told apart
        ' from missing guidance.
        Try
            Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of ValidateGuidance)(objValidateGuidanceID)
            Dim objGuidance As ValidateGuidance = Me.CacheAccessor.Read(Of ValidateGuidance)(intKey)
            If objGuidance IsNot Nothing Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Slow method"

#End Region

End Class
