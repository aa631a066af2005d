''' <summary>
''' Builds the Validate report XML: a root "Validate" element holding a "TC" section (added changes)
''' and, for the specification report, an "NTC" section (not-added changes), each with a total and a
''' list of Clause elements.
''' </summary>
Public MustInherit Class ValidateReportGenerator

#Region "Technical Change Summary Report"

    ''' <summary>
    ''' Builds the Technical Change Summary Report
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="lstOMValidateWrapperList"></param>
    ''' <param name="intCurrentServiceLevel">Service level of the active specifier preset used within the product</param>
    ''' <returns></returns>
    ''' <remarks>
    '''     Creating data for this report requires iterating through the Deleted status items because filtering in SQL is not
    '''     viable if attempting to ensure as many scenarios as possible are covered.
    '''     
    '''     Counters are used instead of querying the returned XDocument as it is faster.
    ''' </remarks>
    Public Shared Function GetTechnicalChangeSummary(objSpecification As Specification, lstOMValidateWrapperList As List(Of ValidateOMGuidanceWrapper), intCurrentServiceLevel As Integer) As XElement

        ' Iteration counters
        Dim intAddedTechnicalChanges As Integer
        ' Separate counter so the NTC total never includes TC changes; GetClauseXML adds to
        ' whichever counter it is passed ByRef.
        Dim intNOT_IntAddedTechnicalChanges As Integer

        Dim lstAddedClauseWrapperList As List(Of ValidateAddedClauseWrapper)

        Dim lstTCAddedEntities As List(Of Entity)
        Dim lstNOT_TCAddedEntities As List(Of Entity)
        Dim lstValidateActions As List(Of ValidateAction)

        Dim xmlElementGenerated As XElement

        ' Generate root
        Dim xTechnicalChangeSummary As New XElement("Validate")

        ' Insert SpecName info
        xTechnicalChangeSummary.Add(New XElement("SpecTitle", objSpecification.Title))

        ' Date Created
        xTechnicalChangeSummary.Add(New XElement("DateCreated", String.Format("{0} {1}", Date.Now.ToLongDateString, Date.Now.ToShortTimeString)))

        ' Config TC Header
        xTechnicalChangeSummary.Add(New XElement("TC",
                                                 New XElement("TotalChanges", ""),
                                                 New XElement("Clauses", "")))

        ' The NTC section is always created, even when empty. The "" content makes it serialise as
        ' an open and close tag pair rather than a self-closing tag.
        xTechnicalChangeSummary.Add(New XElement("NTC",
                                                 New XElement("TotalChanges", ""),
                                                 New XElement("Clauses", "")))

        ' Get clauses with outstanding changes from Validate Guidance Links data
        lstValidateActions = objSpecification.GetOutstandingValidateActions(-1)

        ' Exit early ?
        If (lstValidateActions.Count = 0 And lstOMValidateWrapperList.Count = 0) Then Return Nothing

        ' Get entities with outstanding changes
        lstTCAddedEntities = objSpecification.GetEntitiesByEntityIDs(GetUniqueEntityIDs(lstValidateActions, QUAVOVEX.Enums.TechnicalChangeType.Added))
        ' A clause can be in both sets. GetClauseXML counts every outstanding action on it,
        ' whatever its change type, so the same changes can be counted in TC and in NTC.
        lstNOT_TCAddedEntities = objSpecification.GetEntitiesByEntityIDs(GetUniqueEntityIDs(lstValidateActions, QUAVOVEX.Enums.TechnicalChangeType.Not_Added))

        ' Get Added Entities first
        intAddedTechnicalChanges = 0
        For Each objEntity As Entity In lstTCAddedEntities

            ' Add new clause
            xmlElementGenerated = GetClauseXML(objEntity, _
                                               lstValidateActions, _
                                               objSpecification, _
                                               intAddedTechnicalChanges, _
                                               intCurrentServiceLevel)

            ' First never fails here, because the Clauses element was added to TC above.
            xTechnicalChangeSummary.Elements("TC") _
                .Elements("Clauses") _
                .First _
                .Add(xmlElementGenerated)
        Next

        ' Process any Office Master ADDED changes and Pending Added Prelim Clauses into TC Section ?
        If (lstOMValidateWrapperList.Count > 0) Then

            Dim xElementOM As XElement

            ' TC - Moved changes
            For Each objOMChange As ValidateOMGuidanceWrapper In lstOMValidateWrapperList
                ' Add new clause
                xElementOM = GetOMClauseXML(objOMChange, True, intAddedTechnicalChanges)

                ' Office Master changes in this report are flagged OfficeMasterPending="true", and
                ' each one adds exactly one to the TC total.
                xTechnicalChangeSummary.Elements("TC") _
                .Elements("Clauses") _
                .First _
                .Add(xElementOM)
            Next

        End If

        Dim intContractNumber As Integer

        If String.IsNullOrEmpty(objSpecification.ContractNumber) Then
            intContractNumber = 0
        Else
            ' A non-empty ContractNumber must be numeric text, or CInt throws. Null or empty maps
            ' to contract 0.
            intContractNumber = CInt(objSpecification.ContractNumber)
        End If

        ' Runs only after the early return. When there are no validate actions and no Office
        ' Master changes, no report is built even if pending added clauses exist.
        lstAddedClauseWrapperList = objSpecification.GetAllPendingAddedPrelimClauseInfo(intContractNumber)

        ' Process Pending Added Clauses (limit to prelim clauses only - those who are ClauseParent of Project Entity)
        For Each objAddedWrapper As ValidateAddedClauseWrapper In lstAddedClauseWrapperList

            xmlElementGenerated = GetPendingAddedClauseXML(objAddedWrapper)

            xTechnicalChangeSummary.Elements("TC") _
            .Elements("Clauses") _
            .First _
            .Add(xmlElementGenerated)

            ' Each pending added clause counts as one change, which matches its NoOfChanges of 1.
            intAddedTechnicalChanges += 1
        Next

        ' Update Total Changes for TC section
        xTechnicalChangeSummary.<TC>.<TotalChanges>.Value = CStr(intAddedTechnicalChanges)

        ' Process Clauses with NOT ADDED technical change
        intNOT_IntAddedTechnicalChanges = 0
        For Each objEntity As Entity In lstNOT_TCAddedEntities
            ' Add new clause
            xmlElementGenerated = GetClauseXML(objEntity, _
                                               lstValidateActions, _
                                               objSpecification, _
                                               intNOT_IntAddedTechnicalChanges, _
                                               intCurrentServiceLevel)

            xTechnicalChangeSummary.Elements("NTC") _
                .Elements("Clauses") _
                .First _
                .Add(xmlElementGenerated)
        Next

        ' Update Total Changes for NTC section
        xTechnicalChangeSummary.<NTC>.<TotalChanges>.Value = CStr(intNOT_IntAddedTechnicalChanges)

        ' Sorting runs after the totals are set. Totals do not depend on order, and the order in
        ' which clauses were added is discarded.
        SortSummaryXML(xTechnicalChangeSummary)

        Return xTechnicalChangeSummary

    End Function

    ''' <summary>
    ''' Collects each matching action's item ID and its non-empty parent ID, so parent systems and
    ''' prelims are reported as clauses too. A null TechnicalChangeType compares as 0.
    ''' </summary>
    Private Shared Function GetUniqueEntityIDs(lstValidateActions As List(Of ValidateAction), intTechnicalChangeType As Integer) As List(Of Guid)

        Dim hshUniqueIDs As New HashSet(Of Guid)

        ' Get all unique entity ids from generated lst
        For Each a As ValidateAction In (From x In lstValidateActions Where x.ValidateGuidanceLink.TechnicalChangeType.GetValueOrDefault = intTechnicalChangeType)

            ' Add id
            Try
                ' The HashSet drops duplicates, so an entity with several actions is fetched and
                ' reported once.
                hshUniqueIDs.Add(a.ItemID)
            Catch ex As Exception

            End Try

            ' Add parent system/prelim id ?
            Try
                ' In VB, Guid compared with Nothing means Guid.Empty, so missing parent IDs are
                ' skipped.
                If a.ParentEntityID.GetValueOrDefault <> Nothing Then hshUniqueIDs.Add(a.ParentEntityID.GetValueOrDefault)
            Catch ex As Exception

            End Try

        Next

        ' We should not be generating special/deleting changes if we are already processing other changes
        If intTechnicalChangeType = Nothing And hshUniqueIDs.Count = 0 Then

            ' Technical changes categorised as special/deleting changes
            For Each a As ValidateAction In (From x In lstValidateActions Where x.ValidateGuidanceLink.TechnicalChangeType.GetValueOrDefault = PublishingType.Delete)

                ' Get all unique entity ids from generated lst
                ' Add id
                Try
                    ' Reached only when the requested type is 0 and no action of type 0 exists.
                    ' Delete-type actions are then collected instead.
                    hshUniqueIDs.Add(a.ItemID)
                Catch ex As Exception

                End Try

                ' Add parent system/prelim id ?
                Try
                    If a.ParentEntityID.GetValueOrDefault <> Nothing Then hshUniqueIDs.Add(a.ParentEntityID.GetValueOrDefault)
                Catch ex As Exception

                End Try

            Next

        End If

        ' HashSet order is not defined. SortSummaryXML fixes the final order.
        Return hshUniqueIDs.ToList

    End Function

    ''' <summary>
    ''' Builds one Clause element. It adds this clause's change count to the ByRef total.
    ''' ParentSystemOrPrelimID is filled only when all its actions share one parent; otherwise a
    ''' ParentSystems list is added.
    ''' </summary>
    Private Shared Function GetClauseXML(objEntity As Entity, lstValidateActions As List(Of ValidateAction), objSpecification As Specification, ByRef intTotalTechnicalChanges As Integer, intCurrentServiceLevel As Integer) As XElement

        ' Get the changes for each clause
        Dim lstChangesForEntity As List(Of ValidateAction) = (From va In lstValidateActions Where va.ParentEntityID = objEntity.EntityID OrElse va.ItemID = objEntity.EntityID).ToList

        ' Actions with no ParentSystemOrPrelimID are grouped under Guid.Empty.
        Dim lkChangesForParentSystems As ILookup(Of Guid, ValidateAction) = lstChangesForEntity.ToLookup(Function(a As ValidateAction) a.ParentSystemOrPrelimID.GetValueOrDefault)

        Dim intNoOfChanges As Integer = 0

        ' Get first system in the list(if it's pending adds, there'll only be one 'Ancestor' in the list)
        Dim grpAncestor As IGrouping(Of Guid, ValidateAction) = lkChangesForParentSystems.FirstOrDefault

        Dim x As XElement
        Dim xSystem As XElement

        ' Build using grouped items
        If grpAncestor IsNot Nothing Then

            ' Get unique entityids from current group
            Dim enumIDs As IEnumerable(Of Guid) = (From s In grpAncestor Select s.ItemID).Distinct

            ' Only the first group is counted, as distinct item IDs. For example, actions on items
            ' A, A and B give 2 changes.
            intNoOfChanges = enumIDs.Count
            intTotalTechnicalChanges += intNoOfChanges

        End If

        ' Stays Guid.Empty when the actions span more than one parent system.
        Dim guidAncestorEntityID As Guid = Guid.Empty

        Dim bIsOfficeMasterGrandparentPending As Boolean

        Dim xAncestors As XElement = Nothing

        ' There should be only one grouping here normally, but we can loop here in case .. !
        If lkChangesForParentSystems.Count > 1 Then

            xAncestors = New XElement("ParentSystems")
            ' The empty text keeps the open and close tags when no ancestor qualifies.
            xAncestors.Add("")

            For Each grpAncestorX As IGrouping(Of Guid, ValidateAction) In lkChangesForParentSystems

                ' Missing or excluded ancestors are left out of the list.
                Dim objAncestorEntity As Entity = objSpecification.GetEntityByID(grpAncestorX.Key)

                If objAncestorEntity IsNot Nothing AndAlso Not objAncestorEntity.IsExcluded Then

                    ' Test if ancestor entity is in the OM
                    bIsOfficeMasterGrandparentPending = False
                    ' A non-empty OfficeMasterID marks the system as based on the Office Master.
                    If objAncestorEntity.OfficeMasterID.GetValueOrDefault <> Nothing Then bIsOfficeMasterGrandparentPending = True

                    ' Found parent chain to process, so add those
                    xSystem = New XElement("System", _
                                             New XAttribute("BasedOnOM", bIsOfficeMasterGrandparentPending.ToString.ToLower), _
                                             New XElement("GUID", objAncestorEntity.EntityID), _
                                             New XElement("Title", objAncestorEntity.ClauseTitleFull), _
                                             New XElement("Notation", objAncestorEntity.CAWSNotation), _
                                             New XElement("ClauseType", CInt(objAncestorEntity.Type)))
                    xAncestors.Add(xSystem)

                End If

            Next

        Else

            ' Can ever only be one item in the list !
            guidAncestorEntityID = (From o In lkChangesForParentSystems _
                                    Select o).FirstOrDefault.Key

        End If

        ' determine whether specification item was deleted from the office master
        Dim bIsOfficeMasterClausePending As Boolean = False


        ' Same Office Master test as for ancestors, applied to the clause itself.
        If objEntity.OfficeMasterID.GetValueOrDefault <> Nothing Then
            bIsOfficeMasterClausePending = True
        End If

        ' Check if any changes have renumbers
        Dim bHasValidateRenumber = lstValidateActions.Where(Function(a) (a.ValidateGuidanceLink.ValidateFlagType = ValidateGuidance.enumValidateFlagType.NumberChanged Or a.ValidateGuidanceLink.ValidateFlagType = ValidateGuidance.enumValidateFlagType.ClauseRestructured) And a.ItemID = objEntity.EntityID).Any


        ' InServiceLevel is a bitwise test: true when the entity's service level shares any bit
        ' with the current one. For example, 5 And 4 = 4 gives true, and 2 And 4 = 0 gives false.
        x = New XElement("Clause", _
                         New XAttribute("BasedOnOM", bIsOfficeMasterClausePending.ToString.ToLower), _
                         New XAttribute("HasValidateRenumber", bHasValidateRenumber.ToString.ToLower), _
                         New XElement("GUID", objEntity.EntityID), _
                         New XElement("SourceGUID", objEntity.SourceEntityID.GetValueOrDefault), _
                         New XElement("ParentSystemOrPrelimID", guidAncestorEntityID.ToString), _
                         New XElement("Notation", objEntity.CAWSNotation), _
                         New XElement("Title", objEntity.ClauseTitleFull), _
                         New XElement("NoOfChanges", intNoOfChanges), _
                         New XElement("ClauseType", CInt(objEntity.Type)), _
                         New XElement("InServiceLevel", IIf((objEntity.GetTotalServiceLevel() And intCurrentServiceLevel) <> 0, True, False)))

        ' Adding Nothing is ignored, so ParentSystems appears only for clauses with more than one
        ' parent group.
        x.Add(xAncestors)

        Return x
    End Function

    ''' <summary>
    ''' A pending added clause has no entity yet, so GUID is always Guid.Empty and SourceGUID
    ''' identifies it. The caller does the counting, and InServiceLevel is not written.
    ''' </summary>
    Private Shared Function GetPendingAddedClauseXML(objAdded As ValidateAddedClauseWrapper) As XElement

        ' Test if the added clause is from the office master
        Dim bIsOfficeMasterClausePending = objAdded.Source = ValidateResultWrapper.SourceType.OfficeMaster

        ' Ensure Clause Number is in COMMA format
        Dim strNotation As String = objAdded.Notation
        ' Only a four-part notation is rewritten, e.g. "A_B_C_D" becomes "A-B-C/D". Any other
        ' notation passes through unchanged. A null Notation throws here.
        Dim strValues As String() = strNotation.Split("_"c)

        If strValues.Count = 4 Then
            strNotation = String.Format("{0}-{1}-{2}/{3}", strValues(0), strValues(1), strValues(2), strValues(3))
        End If

        Dim x As New XElement("Clause")

        x.Add(New XAttribute("BasedOnOM", bIsOfficeMasterClausePending.ToString.ToLower))
        x.Add(New XAttribute("HasValidateRenumber", "false"))
        x.Add(New XElement("GUID", Guid.Empty))
        x.Add(New XElement("SourceGUID", objAdded.SourceID))
        x.Add(New XElement("ParentSystemOrPrelimID", objAdded.ParentSystemOrPrelimID.ToString))
        x.Add(New XElement("Notation", strNotation))
        x.Add(New XElement("Title", objAdded.Title))
        x.Add(New XElement("NoOfChanges", 1))
        x.Add(New XElement("ClauseType", CInt(Entity.enumEntityType.Preliminary)))

        Return x

    End Function

#End Region

#Region "Office Master Technical Change Summary Report"

    ''' <summary>
    ''' Builds the Office Master Technical Change Summary (report) excluding pending changes
    ''' </summary>
    ''' <param name="lstOfficeMasterClauseChanges"></param>
    ''' <returns>XElement</returns>
    ''' <remarks>
    '''     Creating data for this report requires iterating through the Deleted status items because filtering in SQL is not
    '''     viable if attempting to ensure as many scenarios as possible are covered.
    '''     
    '''     Counters are used instead of querying the returned XDocument as it is faster.
    ''' </remarks>
    Public Shared Function GetOMTechnicalChangeSummary(lstOfficeMasterClauseChanges As List(Of ValidateOMGuidanceWrapper)) As XElement

        ' Iteration counters
        Dim intNoOfTechnicalChanges As Integer

        Dim xmlElementGenerated As XElement

        ' An empty list returns Nothing rather than an empty report, so callers must check for
        ' Nothing.
        If lstOfficeMasterClauseChanges.Count = 0 Then Return Nothing

        ' Generate root
        Dim xTechnicalChangeSummary As New XElement("Validate")
        ' This report has no SpecTitle and no NTC section. SortSummaryXML copes with the missing
        ' NTC.
        xTechnicalChangeSummary.Add(New XElement("DateCreated", String.Format("{0} {1}", Date.Now.ToLongDateString, Date.Now.ToShortTimeString)))

        ' Add TC Header
        xTechnicalChangeSummary.Add(New XElement("TC",
                                                 New XElement("TotalChanges", ""),
                                                 New XElement("Clauses", "")))

        ' Process TC Added changes first
        intNoOfTechnicalChanges = 0
        For Each objOMChange As ValidateOMGuidanceWrapper In lstOfficeMasterClauseChanges

            ' Add new clause
            xmlElementGenerated = GetOMClauseXML(objOMChange, False, intNoOfTechnicalChanges)

            xTechnicalChangeSummary.Elements("TC") _
                .Elements("Clauses") _
                .First _
                .Add(xmlElementGenerated)

        Next

        ' Update Total Changes for TC section
        xTechnicalChangeSummary.<TC>.<TotalChanges>.Value = CStr(intNoOfTechnicalChanges)

        SortSummaryXML(xTechnicalChangeSummary)

        Return xTechnicalChangeSummary

    End Function

    ''' <summary>
    ''' Every Office Master change counts as exactly one change. The flag is written to the
    ''' OfficeMasterPending attribute: True from the specification report, False from the Office
    ''' Master report.
    ''' </summary>
    Private Shared Function GetOMClauseXML(objOMChange As ValidateOMGuidanceWrapper, bIsOfficeMasterGrandparentPending As Boolean, ByRef intTotalTechnicalChanges As Integer) As XElement

        intTotalTechnicalChanges += 1 ' We just add

        ' Ensure Clause Number is in COMMA format
        Dim strNotation As String = objOMChange.Notation
        Dim strValues As String() = strNotation.Split("_"c)

        If strValues.Count = 4 Then
            strNotation = String.Format("{0}-{1}-{2}/{3}", strValues(0), strValues(1), strValues(2), strValues(3))
        End If

        ' Make clause
        Dim x As New XElement("Clause")

        ' A Boolean attribute value serialises as lowercase "true" or "false".
        x.Add(New XAttribute("OfficeMasterPending", bIsOfficeMasterGrandparentPending))
        x.Add(New XAttribute("BasedOnOM", "true"))
        x.Add(New XAttribute("HasValidateRenumber", "false"))
        x.Add(New XElement("GUID", objOMChange.EntityID))
        x.Add(New XElement("SourceGUID", objOMChange.SourceEntityID.GetValueOrDefault))
        x.Add(New XElement("Notation", strNotation))
        x.Add(New XElement("Title", objOMChange.Title))
        x.Add(New XElement("NoOfChanges", 1))
        x.Add(New XElement("ClauseType", objOMChange.EntityType))

        Return x

    End Function

#End Region

#Region "Supporting Methods"

    ''' <summary>
    ''' Orders Clause elements by Notation text, not by number, so "10" sorts before "9". Clauses
    ''' with equal notations keep their relative order.
    ''' </summary>
    Private Shared Sub SortSummaryXML(ByRef xSummary As XElement)
        Try

            ' TC first
            Dim xTCSystem As XElement = xSummary.Elements("TC").Elements("Clauses").FirstOrDefault

            ' Sort document
            If xTCSystem IsNot Nothing Then

                ' ToList runs the query before RemoveAll. A lazy query would read the already
                ' cleared children and re-add nothing.
                Dim lstTCXElements As List(Of XElement) = (From s In xTCSystem.Elements("Clause") _
                                                                        Order By s.<Notation>.Value _
                                                                        Select s).ToList

                ' Clear this nodes children
                xTCSystem.RemoveAll()

                ' Add new sorted children
                xTCSystem.Add(lstTCXElements)

            End If

            ' NTC next
            Dim xNTCSystem As XElement = xSummary.Elements("NTC").Elements("Clauses").FirstOrDefault

            ' Sort document
            If xNTCSystem IsNot Nothing Then

                Dim lstNTCXElements As List(Of XElement) = (From s In xNTCSystem.Elements("Clause") _
                                                                        Order By s.<Notation>.Value _
                                                                        Select s).ToList

                ' Clear this nodes children
                xNTCSystem.RemoveAll()

                ' Add new sorted children
                xNTCSystem.Add(lstNTCXElements)

            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

End Class
