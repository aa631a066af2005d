Partial Public Class ValidateDownloadHelper

    ''' <summary>
    ''' The classification items based on vendor or office master items, each with the last date
    ''' guidance came for it; those created after the earliest guidance since the last poll are left out.
    ''' </summary>
    Private Function GetValidateItemWrappersForClassificationItems() As List(Of ValidateItemWrapper)
        ' Builds one wrapper for each classification item that can receive vendor guidance; the
        ' list feeds the matching in UpdateSpecWithValidateFlagsUsingNewDataLayers, which pairs
        ' results to wrappers by SourceItemID.
        Dim lstItemWrappers As New List(Of ValidateItemWrapper)
        For Each objCI As ClassificationItem In m_lstClassficationItems
            ' A missing source ID becomes Guid.Empty through GetValueOrDefault, so a null ID and
            ' an empty ID are both skipped.
            If objCI.SourceClassificationItemID.GetValueOrDefault() = Guid.Empty Then Continue For
            ' Classification items are always compared with the vendor cut-off, never the office
            ' master one. A missing CreatedDate becomes Date.MinValue, so such an item is never
            ' skipped here.
            If objCI.CreatedDate.GetValueOrDefault() > m_dteEarliestQUAVOVEXGuidanceSinceLastPoll Then Continue For

            ' Passing Nothing for the office master ID means only guidance keyed on the item's own
            ' ID is counted.
            Dim dteLastVG As Date = GetLastValidateGuidanceDate(objCI.ClassificationItemID, Nothing)
            ' MinValue is the "no guidance" marker from GetLastValidateGuidanceDate; the creation
            ' date then stands in, so an item that has never had guidance counts as validated when
            ' it was created.
            If dteLastVG = DateTime.MinValue Then dteLastVG = objCI.CreatedDate.GetValueOrDefault()

            ' The item is its own parent here, the source type is fixed to QUAVOVEX and the
            ' wrapper is never parked.
            lstItemWrappers.Add(New ValidateItemWrapper With {
                .ItemID = objCI.ClassificationItemID,
                .SourceItemID = objCI.SourceClassificationItemID.GetValueOrDefault(),
                .ParentSystemOrPrelimID = objCI.ClassificationItemID,
                .ParentSystemOrPrelimNotation = objCI.Notation,
                .ItemType = ValidateItemWrapper.ItemWrapperType.ClassificationItem,
                .ItemSourceType = ValidateItemWrapper.SourceType.QUAVOVEX,
                .LastValidatedDate = dteLastVG,
                .IsParked = False,
                .IsExcluded = objCI.IsExcluded})
        Next
        Return lstItemWrappers
    End Function

    ''' <summary>
    ''' The clauses based on vendor or office master clauses, once for each system or preliminary
    ''' section they sit in, in the same way as the keywords.
    ''' </summary>
    Private Function GetValidateItemWrappersForEntities() As List(Of ValidateItemWrapper)
        Dim lstItemWrappers As New List(Of ValidateItemWrapper)
        For Each objEntity As Entity In m_lstEntities
            ' Each entity is tied to the job's specification before its source type and notation
            ' are read below.
            objEntity.ParentSpec = m_specification
            ' Clauses with neither a vendor source ID nor an office master ID have nothing to be
            ' validated against.
            If Not (objEntity.SourceEntityID.GetValueOrDefault() <> Guid.Empty OrElse objEntity.OfficeMasterID.GetValueOrDefault() <> Guid.Empty) Then Continue For
            Dim srcType As ValidateItemWrapper.SourceType = GetUpdateSourceForEntity(objEntity)
            ' The cut-off follows the clause's source: the vendor date for QUAVOVEX, the office
            ' master date for any other source.
            Dim dteEarliest As Date = If(srcType = ValidateItemWrapper.SourceType.QUAVOVEX, m_dteEarliestQUAVOVEXGuidanceSinceLastPoll, m_dteEarliestOMGuidanceSinceLastPoll)
            If objEntity.CreatedDate.GetValueOrDefault() > dteEarliest Then Continue For

            ' Guidance keyed on the clause's own ID and guidance keyed on its office master ID
            ' both count towards the last date.
            Dim dteLastVG As Date = GetLastValidateGuidanceDate(objEntity.EntityID, objEntity.OfficeMasterID)
            If dteLastVG = DateTime.MinValue Then dteLastVG = objEntity.CreatedDate.GetValueOrDefault()

            Dim lstParents As List(Of Tuple(Of Guid, String))
            ' In the office master editor, when a primary office master entity is set, every
            ' clause gets that entity as its only parent instead of its linked systems.
            If m_specification.IsOfficeMasterEditor AndAlso m_primaryOfficeMasterEntity IsNot Nothing Then
                lstParents = New List(Of Tuple(Of Guid, String)) From {Tuple.Create(m_primaryOfficeMasterEntity.EntityID, m_primaryOfficeMasterEntity.Notation)}
            Else
                lstParents = GetParentSystemAndNotationForEntity(objEntity.EntityID)
            End If

            ' One wrapper is added per parent. A clause linked under two systems gives two
            ' wrappers with the same ItemID and different parents. An empty parent list adds none.
            For Each objParent In lstParents
                lstItemWrappers.Add(New ValidateItemWrapper With {
                    .ItemID = objEntity.EntityID,
                    .SourceItemID = objEntity.SourceEntityID.GetValueOrDefault(),
                    .OfficeMasterItemID = objEntity.OfficeMasterID.GetValueOrDefault(),
                    .ParentSystemOrPrelimID = objParent.Item1,
                    .ParentSystemOrPrelimNotation = objParent.Item2,
                    .ParentEntityID = objEntity.EntityID,
                    .ItemType = ValidateItemWrapper.ItemWrapperType.Entity,
                    .ItemSourceType = srcType,
                    .LastValidatedDate = dteLastVG,
                    .IsParked = objEntity.IsParked,
                    .IsExcluded = objEntity.IsExcluded})
            Next
        Next
        Return lstItemWrappers
    End Function

    ''' <summary>
    ''' The latest date of the guidance held for an item (or for its office master item); MinValue
    ''' when there is none.
    ''' </summary>
    Private Function GetLastValidateGuidanceDate(ByVal objItemID As Guid, ByVal objOfficeMasterID As Guid?) As DateTime
        ' A missing office master ID becomes Guid.Empty, and the objOMID <> Guid.Empty test stops
        ' guidance with an empty SourceItemID from matching on it.
        Dim objOMID As Guid = objOfficeMasterID.GetValueOrDefault()
        Dim lstDates = m_lstCurrentVG.Where(Function(vg) vg.LastModifiedDate.HasValue AndAlso
                                                (vg.SourceItemID = objItemID OrElse (objOMID <> Guid.Empty AndAlso vg.SourceItemID = objOMID))).
                                      Select(Function(vg) vg.LastModifiedDate.Value).ToList()
        ' Guidance without a LastModifiedDate is ignored. Of two matching dates, the later one is
        ' returned.
        Return If(lstDates.Any(), lstDates.Max(), DateTime.MinValue)
    End Function

    ''' <summary>
    ''' The systems (ID and notation) a clause is linked under; a clause under none stands for itself.
    ''' </summary>
    Private Function GetParentSystemAndNotationForEntity(ByVal objEntityID As Guid?) As List(Of Tuple(Of Guid, String))
        Dim objID As Guid = objEntityID.GetValueOrDefault()
        Dim lstParents As New List(Of Tuple(Of Guid, String))
        ' A link whose system is not in m_lstEntities adds nothing. Duplicate links add duplicate
        ' tuples.
        For Each objLink In m_lstLinkEntityToParentSystem.Where(Function(l) l.EntityID = objID)
            Dim objSystem As Entity = m_lstEntities.FirstOrDefault(Function(e) e.EntityID = objLink.SystemID)
            If objSystem IsNot Nothing Then
                objSystem.ParentSpec = m_specification
                lstParents.Add(Tuple.Create(objSystem.EntityID, objSystem.Notation))
            End If
        Next
        ' With no linked system found, the clause stands as its own parent. If the clause itself
        ' is not loaded, the list stays empty.
        If Not lstParents.Any() Then
            Dim objSelf As Entity = m_lstEntities.FirstOrDefault(Function(e) e.EntityID = objID)
            If objSelf IsNot Nothing Then
                objSelf.ParentSpec = m_specification
                lstParents.Add(Tuple.Create(objSelf.EntityID, objSelf.Notation))
            End If
        End If
        Return lstParents
    End Function

    ''' <summary>
    ''' Turns the guidance that polling brought into records: one ValidateGuidance for each result
    ''' that concerns an item of the job, and one outstanding ValidateAction for each place the item
    ''' sits in. The guidance of a source goes under the poll of that source (the vendor's poll, or
    ''' the poll of strServerID). The new records are returned, not yet added.
    ''' </summary>
    Public Function UpdateSpecWithValidateFlagsUsingNewDataLayers(ByVal lstItems As List(Of ValidateItemWrapper),
                                                                  ByVal lstResults As List(Of ValidateResultWrapper),
                                                                  ByVal dicPollIDs As Dictionary(Of Guid, String),
                                                                  ByVal strServerID As String) As List(Of QUAVOVEXSpecObject)
        Dim lstNew As New List(Of QUAVOVEXSpecObject)
        ' A Nothing result list gives an empty list rather than an error.
        If lstResults Is Nothing Then Return lstNew

        For Each objResult As ValidateResultWrapper In lstResults
            ' An item matches by its source ID or its office master ID. The Guid.Empty guard keeps
            ' items with no office master ID from matching a result whose SourceItemID is empty.
            ' Items whose derived item is parked or deleted drop out.
            Dim lstMatches = lstItems.Where(Function(i) i.SourceItemID = objResult.SourceItemID OrElse
                                                (i.OfficeMasterItemID <> Guid.Empty AndAlso i.OfficeMasterItemID = objResult.SourceItemID)).
                                      Where(Function(i) Not GetDerivedItemIsParkedOrDeleted(i)).ToList()
            ' A result that matches no remaining item creates no guidance and no actions.
            If Not lstMatches.Any() Then Continue For

            Dim strPollServer As String = If(objResult.Source = ValidateResultWrapper.SourceType.QUAVOVEX, QUAVOVEX_SERVER_ID, strServerID)
            ' The poll is found by its server string, and the first matching entry wins. With no
            ' match, FirstOrDefault over Guid keys yields Guid.Empty.
            Dim objPollID As Guid = dicPollIDs.Where(Function(p) p.Value = strPollServer).Select(Function(p) p.Key).FirstOrDefault()

            Dim objGuidance As ValidateGuidance = ValidateGuidance.CreateNewValidateGuidance(m_specification)
            With objGuidance
                .SourceItemID = objResult.SourceItemID
                ' With several matches, only the first item becomes the guidance's document item;
                ' the rest are reached only through their actions.
                .DocumentItemID = lstMatches.First().ItemID
                .ValidateFlagType = objResult.ValidateFlagType
                .TechnicalChangeType = objResult.TechnicalChangeType
                .Title = objResult.Title
                .GuidanceXML = objResult.GuidanceXML
                .AuthorID = objResult.AuthorID
                .EditorID = objResult.EditorID
                ' The two-argument If uses the current time when the result carries no date.
                .LastModifiedDate = If(objResult.LastModifiedDate, DateTime.Now)
                .ValidatePollingID = objPollID
                .SourceType = CInt(objResult.Source)
            End With
            lstNew.Add(objGuidance)

            ' Each matching wrapper gets its own Pending action sharing the one guidance. A clause
            ' under two systems therefore gets two actions.
            For Each objItem As ValidateItemWrapper In lstMatches
                Dim objAction As ValidateAction = ValidateAction.CreateNewValidateAction(m_specification, objGuidance)
                With objAction
                    .ItemID = objItem.ItemID
                    .DateCreated = DateTime.Now
                    ' The modified date is copied from the created date, so the two are equal
                    ' rather than two separate Now readings.
                    .DateLastModified = .DateCreated
                    .ActionStatus = ValidateAction.ValidateActionStatus.Pending
                    .ParentEntityID = objItem.ParentEntityID
                    .ParentSystemOrPrelimID = objItem.ParentSystemOrPrelimID
                    .ParentSystemOrPrelimNotation = objItem.ParentSystemOrPrelimNotation
                End With
                lstNew.Add(objAction)
            Next
        Next
        ' In the returned list each guidance comes before the actions that point to it.
        Return lstNew
    End Function

End Class
