' Builds the list of ValidateItemWrapper records for items whose validate guidance is older than
' the latest QUAVOVEX or Office Master poll. The constructor loads guidance, parent-system links,
' entities, classification items and non-excluded keywords once. When the specification is an
' Office Master editor they come from its cache; otherwise they come from repositories.
' BuildListOfItemsToValidate must be called after construction: it stores the two poll dates in
' fields and then runs the classification item, entity and keyword builders, which read those
' fields and the loaded lists.
Imports QUAVOVEXLogging
Imports DorvaBex.Factories

Partial Public Class ValidateDownloadHelper

    Public Const QUAVOVEX_SERVER_ID As String = "QUAVOVEX"

    ''' <summary>
    ''' These lists are filled once by the constructor and are read by the builders and lookups
    ''' below without reloading.
    ''' </summary>
    Private m_lstCurrentVG As List(Of ValidateGuidance)
    Private m_lstLinkEntityToParentSystem As List(Of EntityParentSystemLinkInfo)
    Private m_lstEntities As List(Of Entity)
    Private m_lstClassficationItems As List(Of ClassificationItem)
    Private m_lstKeywords As List(Of Keyword)

    ''' <summary>
    ''' The specification is kept so that entities looked up later can have it attached as their
    ''' ParentSpec.
    ''' </summary>
    Private m_specification As Specification


    Public Sub New(specification As Specification)

        Try

            m_specification = specification

            ' Both branches load the same five lists, and both drop excluded keywords, so the
            ' builders work the same whichever source was used.
            If m_specification.IsOfficeMasterEditor Then

                m_lstCurrentVG = m_specification.CacheAccessor.Read(Of ValidateGuidance)().ToList()
                m_lstLinkEntityToParentSystem = m_specification.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().ToList()
                m_lstEntities = m_specification.CacheAccessor.Read(Of Entity)().ToList()
                m_lstClassficationItems = m_specification.CacheAccessor.Read(Of ClassificationItem)().ToList()
                m_lstKeywords = m_specification.CacheAccessor.Read(Of Keyword)().Where(Function(k) Not k.Excluded).ToList()

                ' A lone preliminary entity is taken as the primary Office Master clause.
                ' Otherwise the first entity with no parent entities is used: for entities [A with
                ' a parent, B with none], B is chosen.
                If m_lstEntities.Count() = 1 AndAlso (m_lstEntities.First().Type = Entity.enumEntityType.Preliminary) Then
                    'TT16542
                    'On the assumption that creating a CAN with a single preliminary entity is acceptable,
                    'check to see whether the end-user has created a CAN with one preliminary clause (i.e. 0.1),
                    'and if so then treat this entity as the primary Office Master clause. If there is more than
                    'one entity in the CAN then we can't use this logic, and we will use the original logic
                    'to find the lowest entity
                    m_primaryOfficeMasterEntity = m_lstEntities.First()
                Else
                    'We want to find a preliminary entity that has no parent entities
                    m_primaryOfficeMasterEntity = m_lstEntities.Where(Function(e) Not e.GetParentEntities.Any()).FirstOrDefault()

                End If

                ' The keyword builder needs this entity on the Office Master editor path, so a
                ' missing one fails here at construction.
                If m_primaryOfficeMasterEntity Is Nothing Then Throw New Exception("Unable to find primary Office Master clause.")

            Else

                ' One open connection is shared by all five repositories, and each repository is
                ' disposed before the next is created.
                Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(specification.URL)
                    conn.Open()

                    Using lxRepo As New ValidateGuidanceRepository(specification, conn)
                        m_lstCurrentVG = lxRepo.GetAll(Nothing)
                    End Using

                    Using soRepo As New EntityParentSystemLinkInfoRepository(specification, conn)
                        m_lstLinkEntityToParentSystem = soRepo.GetAll(Nothing)
                    End Using

                    Using eRepo As New EntityRepository(specification, conn)
                        m_lstEntities = eRepo.GetAll(Nothing)
                    End Using

                    Using ciRepo As New ClassificationItemRepository(specification, conn)
                        m_lstClassficationItems = ciRepo.GetAll(Nothing)
                    End Using

                    Using kwRepo As New KeywordRepository(specification, conn)
                        ' The keyword repository gets a predicate that excludes keywords flagged
                        ' Excluded, as the cache branch does.
                        m_lstKeywords = kwRepo.GetAll(Function(k) Not k.Excluded)
                    End Using

                    conn.Close()
                End Using

            End If

        Catch ex As Exception
            ' The error is logged and then rethrown with a bare Throw, which keeps the original
            ' stack trace for the caller.
            Logging.WriteLogEntry(ex)
            Throw
        End Try

    End Sub


    Enum ValidateSourceItemType
        NotSet
        ClassificationItem
        System
        PrelimWorksection
        Entity
        PrelimEntity
        Keyword
    End Enum

    ''' <summary>
    ''' These are set on each BuildListOfItemsToValidate call and read by the keyword filter, so the
    ''' builders only see the dates of the current call.
    ''' </summary>
    Private m_dteEarliestQUAVOVEXGuidanceSinceLastPoll As DateTime
    Private m_dteEarliestOMGuidanceSinceLastPoll As DateTime

    Private m_keywordIdsWithMissingParents As List(Of Guid)
    Private m_parentKeywordLookup As Dictionary(Of String, Guid)
    ''' <summary>
    ''' This is set only in the Office Master editor branch of the constructor and stays Nothing
    ''' otherwise.
    ''' </summary>
    Private m_primaryOfficeMasterEntity As Entity

    Public Function BuildListOfItemsToValidate(specification As Specification, dteEarliestQUAVOVEXGuidanceSinceLastPoll As DateTime, dteEarliestOMGuidanceSinceLastPoll As DateTime) As List(Of ValidateItemWrapper)

        Dim lstItemWrappers = New List(Of ValidateItemWrapper)

        ' The dates must be stored before the builders run, because the builders read these fields
        ' instead of parameters.
        m_dteEarliestQUAVOVEXGuidanceSinceLastPoll = dteEarliestQUAVOVEXGuidanceSinceLastPoll
        m_dteEarliestOMGuidanceSinceLastPoll = dteEarliestOMGuidanceSinceLastPoll

        ' The result holds classification item wrappers first, then entity wrappers, then keyword
        ' wrappers.
        lstItemWrappers.AddRange(GetValidateItemWrappersForClassificationItems())
        lstItemWrappers.AddRange(GetValidateItemWrappersForEntities())
        lstItemWrappers.AddRange(GetValidateItemWrappersForKeywords())

        Return lstItemWrappers
    End Function


    ''' <summary>
    ''' Build list of ItemWrappers of all items to be validated
    ''' </summary>
    Private Function GetValidateItemWrappersForKeywords() As List(Of ValidateItemWrapper)

        Dim lstItemWrappers As New List(Of ValidateItemWrapper)

        For Each kw In m_lstKeywords

            ' A keyword is skipped if it has neither a source nor an Office Master ID, or if it
            ' has a creation date later than the poll date for its kind. The QUAVOVEX date applies
            ' when the keyword is not based on an Office Master, the OM date otherwise. For
            ' example, an OM-based keyword created on day 12 with an OM poll date of day 10 is
            ' skipped. Keywords with no creation date never hit the date test.
            If Not (kw.SourceKeywordID.GetValueOrDefault() <> Guid.Empty Or kw.OfficeMasterID.GetValueOrDefault() <> Guid.Empty) OrElse (kw.CreatedDate.GetValueOrDefault() > DateTime.MinValue AndAlso ((kw.CreatedDate.GetValueOrDefault() > m_dteEarliestQUAVOVEXGuidanceSinceLastPoll And Not kw.IsBasedOnOfficeMaster(False)) Or (kw.CreatedDate.GetValueOrDefault() > m_dteEarliestOMGuidanceSinceLastPoll And kw.IsBasedOnOfficeMaster(False)))) Then
                Continue For
            End If

            ' When the keyword has no guidance (MinValue), its creation date stands in as the last
            ' validated date.
            Dim dteLastVG As Date = GetLastValidateGuidanceDate(kw.KeywordID, kw.OfficeMasterID)

            If dteLastVG = DateTime.MinValue Then dteLastVG = kw.CreatedDate.GetValueOrDefault()

            Dim srcType As ValidateItemWrapper.SourceType = GetUpdateSourceForKeyword(kw)

            ' The keyword is included only if its last validated date is before the poll date
            ' matching its source. With source OfficeMaster and an OM poll date of day 5, a date
            ' of day 3 is included and a date of day 7 is not.
            If (dteLastVG < m_dteEarliestQUAVOVEXGuidanceSinceLastPoll AndAlso srcType = ValidateItemWrapper.SourceType.QUAVOVEX) OrElse (dteLastVG < m_dteEarliestOMGuidanceSinceLastPoll AndAlso srcType = ValidateItemWrapper.SourceType.OfficeMaster) Then
                If Not kw.ParentSpec.IsOfficeMasterEditor() Then

                    ' One wrapper is made per pair returned for the keyword's parent entity, with
                    ' the first item as the ID and the second as the notation. If no pairs come
                    ' back, the keyword adds nothing.
                    Dim lstParentSysIDs = GetParentSystemAndNotationForEntity(kw.ParentEntityID)

                    For Each objKVP In lstParentSysIDs

                        Dim objVGW As New ValidateItemWrapper
                        With objVGW
                            .ItemID = kw.KeywordID
                            .SourceItemID = kw.SourceKeywordID.GetValueOrDefault
                            .OfficeMasterItemID = kw.OfficeMasterID.GetValueOrDefault
                            .ParentSystemOrPrelimID = objKVP.Item1
                            .ParentSystemOrPrelimNotation = objKVP.Item2
                            .ParentEntityID = kw.ParentEntityID
                            .ItemType = ValidateItemWrapper.ItemWrapperType.Keyword
                            .ItemSourceType = srcType
                            .LastValidatedDate = dteLastVG
                            .IsParked = kw.IsParked
                            .IsExcluded = kw.Excluded

                        End With

                        lstItemWrappers.Add(objVGW)

                    Next

                Else

                    ' On the editor path exactly one wrapper is made, and the primary Office
                    ' Master entity stands in as the parent system.
                    If m_primaryOfficeMasterEntity Is Nothing Then Throw New Exception("No primary Office Master entity has been set.")

                    Dim objVGW As New ValidateItemWrapper
                    With objVGW
                        .ItemID = kw.KeywordID
                        .SourceItemID = kw.SourceKeywordID.GetValueOrDefault
                        .OfficeMasterItemID = kw.OfficeMasterID.GetValueOrDefault
                        .ParentSystemOrPrelimID = m_primaryOfficeMasterEntity.EntityID
                        .ParentSystemOrPrelimNotation = m_primaryOfficeMasterEntity.Notation
                        .ParentEntityID = kw.ParentEntityID
                        .ItemType = ValidateItemWrapper.ItemWrapperType.Keyword
                        .ItemSourceType = srcType
                        .LastValidatedDate = dteLastVG
                        .IsParked = kw.IsParked
                        .IsExcluded = kw.Excluded

                    End With

                    lstItemWrappers.Add(objVGW)

                End If

            End If

        Next

        Return lstItemWrappers

    End Function

    ''' <summary>
    ''' Return the Last Suggested date for all VGs on the given list of ClassificationItem objects.
    ''' </summary>
    Private Function GetLastValidateGuidanceDate(classificationItemsToCheck As List(Of ClassificationItem)) As DateTime

        ' Keeps the latest date across all given items. An empty list, or items without guidance,
        ' returns MinValue, the same value the keyword path treats as having no guidance.
        Dim dteLastValidateGuidanceDate = DateTime.MinValue

        For Each objCI In classificationItemsToCheck
            Dim dteLastVG As Date = GetLastValidateGuidanceDate(objCI.ClassificationItemID, Nothing)
            If dteLastVG > dteLastValidateGuidanceDate Then dteLastValidateGuidanceDate = dteLastVG
        Next

        Return dteLastValidateGuidanceDate

    End Function

    Private Function GetParentKeywordLookupKey(kw As Keyword) As Object

        Dim parentLookupKey As Object
        ' A non-empty Office Master ID wins; otherwise the source keyword ID is used. Either ID's
        ' text is concatenated with the parent entity ID's text, with no separator.
        If kw.OfficeMasterID.HasValue AndAlso kw.OfficeMasterID <> Guid.Empty Then
            parentLookupKey = kw.OfficeMasterID.ToString() & kw.ParentEntityID.ToString()
        Else
            parentLookupKey = kw.SourceKeywordID.ToString() & kw.ParentEntityID.ToString()
        End If
        Return parentLookupKey
    End Function

    Private Function GetDerivedItemIsParkedOrDeleted(objDerivedItem As ValidateItemWrapper) As Boolean
        ' A missing IsParked or IsExcluded flag counts as False. A missing parent entity ID
        ' becomes Guid.Empty before the lookup.
        If objDerivedItem.IsParked.GetValueOrDefault Or objDerivedItem.IsExcluded.GetValueOrDefault Then Return True

        If GetParentEntityIsParkedOrDeleted(objDerivedItem.ParentEntityID.GetValueOrDefault) Then Return True

        Return False

    End Function
    Private Function GetParentEntityIsParkedOrDeleted(objParentEntityID As Guid) As Boolean

        Dim objParentEntity As Entity = m_lstEntities.Where(Function(en) en.EntityID = objParentEntityID).FirstOrDefault()

        If objParentEntity IsNot Nothing Then
            ' The specification is attached to the entity object held in m_lstEntities, so the
            ' change persists there. An entity that is not found counts as neither parked nor
            ' excluded.
            objParentEntity.ParentSpec = m_specification
            Return (objParentEntity.IsParked Or objParentEntity.IsExcluded)
        Else
            Return False
        End If

    End Function

    Private Function GetUpdateSourceForEntity(objEntity As Entity) As ValidateItemWrapper.SourceType

        ' Entities report OfficeMaster when IsBasedOnOfficeMaster(True) holds, and QUAVOVEX
        ' otherwise.
        Return If(objEntity.IsBasedOnOfficeMaster(True), ValidateItemWrapper.SourceType.OfficeMaster, ValidateItemWrapper.SourceType.QUAVOVEX)

    End Function

    Private Function GetUpdateSourceForKeyword(objKeyword As Keyword) As ValidateItemWrapper.SourceType

        ' This passes True, while the keyword filter passes False to the same method, so the two
        ' calls can disagree for one keyword.
        Return If(objKeyword.IsBasedOnOfficeMaster(True), ValidateItemWrapper.SourceType.OfficeMaster, ValidateItemWrapper.SourceType.QUAVOVEX)

    End Function
End Class
