' Builds XML reports of what changed in a specification between two revision labels, or between
' one label and the current state, which is labelled Today. CompareWorksections and ComparePrelims
' pick the sections to report and classify each one as added or present in both. They then nest a
' per-section Comparison that pairs entity XML by ID, classifies each entity, and appends count
' summaries. A section whose Change was left empty gets its status afterwards from those entity
' results. For a changed entity, both bodies are normalised and diffed, the original is rebuilt on
' the changed entity's layout, and keywords and values get change attributes. All members are
' Shared and work by mutating XElement trees in place; nodes to drop are first tagged with a
' REMOVETHIS attribute and then removed in one pass.
Imports System.Xml
Imports QUAVOVEXMultiplayerManager
Imports QUAVOVEXSpecificationUtil

''' <summary>
''' Holds only Shared members and nested types. Because it is MustInherit it cannot be created
''' directly, so its routines are called through the class name.
''' </summary>
Public MustInherit Class RevisionComparer
#Region "Subs"
#Region "Constants"
    ''' <summary>
    '''Change text in a comparison 
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CHANGE_CHANGED_TEXT As String = "changed"
    ''' <summary>
    ''' These strings are written into Change elements and change attributes and are later matched
    ''' as exact, case-sensitive text. AddChangeSummary matches its own literal copies of added,
    ''' changed, removed, parked and unparked, so changing one of these values means changing those
    ''' literals as well.
    ''' </summary>
    Private Const CHANGE_ADDED_TEXT As String = "added"
    Private Const CHANGE_REMOVED_TEXT As String = "removed"
    Private Const CHANGE_PARKED_TEXT As String = "parked"
    Private Const CHANGE_UNPARKED_TEXT As String = "unparked"
    ''' <summary>
    ''' Set only by GetEntityComparisonXML, when entity bodies match but titles differ. The summary
    ''' builders never count it, but the section status routines treat it as a change because it is
    ''' not the unchanged text.
    ''' </summary>
    Private Const CHANGE_EDITED_TITLE_TEXT As String = "editedtitle"
    ''' <summary>
    ''' The one entity status that does not push a system, worksection or prelim towards changed
    ''' when section status is resolved.
    ''' </summary>
    Private Const CHANGE_UNCHANGED_TEXT As String = "unchanged"
    ''' <summary>
    '''Today Label text
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TODAY_LABEL_TEXT As String = "Today"
#End Region

#Region "Compare"
#Region "Specification"
    ''' <summary>
    ''' Counts the Change values of systems and prelims directly under the comparison root and
    ''' appends one Summary element with the combined totals. For example, 2 systems added and 1
    ''' prelim added give Added 3. Because the element is appended at call time, it reflects only
    ''' the Systems and Prelims children already present.
    ''' </summary>
    Private Shared Sub AddProjectChangeSummary(ByRef xComparison As XElement)
        ' Each query walks only Systems/System/Change below the root and counts exact text
        ' matches. A Change holding any other value, such as unchanged or editedtitle, is not
        ' counted in any total.
        Dim intSystemAdditions As Integer = (From c In xComparison.Elements("Systems").Elements("System").Elements("Change")
                                             Where c.Value = CHANGE_ADDED_TEXT
                                             Select c).Count
        Dim intSystemChanges As Integer = (From c In xComparison.Elements("Systems").Elements("System").Elements("Change")
                                           Where c.Value = CHANGE_CHANGED_TEXT
                                           Select c).Count
        Dim intSystemDeletions As Integer = (From c In xComparison.Elements("Systems").Elements("System").Elements("Change")
                                           Where c.Value = CHANGE_REMOVED_TEXT
                                           Select c).Count
        Dim intSystemParked As Integer = (From c In xComparison.Elements("Systems").Elements("System").Elements("Change")
                                             Where c.Value = CHANGE_PARKED_TEXT
                                             Select c).Count
        Dim intSystemUnparked As Integer = (From c In xComparison.Elements("Systems").Elements("System").Elements("Change")
                                           Where c.Value = CHANGE_UNPARKED_TEXT
                                           Select c).Count

        ' The prelim counts use the same five queries over Prelims/Prelim/Change, so the two
        ' groups are counted separately before being added together.
        Dim intPrelimAdditions As Integer = (From c In xComparison.Elements("Prelims").Elements("Prelim").Elements("Change")
                                             Where c.Value = CHANGE_ADDED_TEXT
                                             Select c).Count
        Dim intPrelimChanges As Integer = (From c In xComparison.Elements("Prelims").Elements("Prelim").Elements("Change")
                                           Where c.Value = CHANGE_CHANGED_TEXT
                                           Select c).Count
        Dim intPrelimDeletions As Integer = (From c In xComparison.Elements("Prelims").Elements("Prelim").Elements("Change")
                                             Where c.Value = CHANGE_REMOVED_TEXT
                                             Select c).Count

        Dim intPrelimParked As Integer = (From c In xComparison.Elements("Prelims").Elements("Prelim").Elements("Change")
                                             Where c.Value = CHANGE_PARKED_TEXT
                                             Select c).Count
        Dim intPrelimUnparked As Integer = (From c In xComparison.Elements("Prelims").Elements("Prelim").Elements("Change")
                                           Where c.Value = CHANGE_UNPARKED_TEXT
                                           Select c).Count

        'combine systems and prelim entries add removed and changed
        intSystemAdditions = intSystemAdditions + intPrelimAdditions
        ' From here the intSystem variables hold the combined system-plus-prelim totals, not
        ' system-only counts.
        intSystemChanges = intSystemChanges + intPrelimChanges
        intSystemDeletions = intSystemDeletions + intPrelimDeletions
        intSystemParked = intSystemParked + intPrelimParked
        intSystemUnparked = intSystemUnparked + intPrelimUnparked
        ' Embedding an empty string gives the element empty text content, so it is written with an
        ' end tag even when no counts follow.
        Dim projectSummary As XElement = <Summary><%= "" %></Summary>
        ' Only non-zero totals produce an element, so a reader of the summary must treat a missing
        ' Added, Changed, Removed, Parked or Unparked element as zero.
        If (intSystemAdditions > 0) Then
            projectSummary.Add(<Added><%= intSystemAdditions %></Added>)
        End If

        If (intSystemChanges > 0) Then
            projectSummary.Add(<Changed><%= intSystemChanges %></Changed>)
        End If

        If (intSystemDeletions > 0) Then
            projectSummary.Add(<Removed><%= intSystemDeletions %></Removed>)
        End If

        If (intSystemParked > 0) Then
            projectSummary.Add(<Parked><%= intSystemParked %></Parked>)
        End If

        If (intSystemUnparked > 0) Then
            projectSummary.Add(<Unparked><%= intSystemUnparked %></Unparked>)
        End If
        xComparison.Add(projectSummary)
    End Sub

    ''' <summary>
    ''' Decides how one system appears in a report from its XML in each label. Missing from both, or
    ''' excluded in both, returns Nothing. Present or included only in the second label gives an
    ''' added element, and included in the first but excluded in the second gives a removed one.
    ''' Included in both gives a two-version element. A system present only in the first label
    ''' matches no branch, so Nothing is returned.
    ''' </summary>
    Private Shared Function CompareSystemEntityXML(ByVal objEntityID As Guid, ByVal xFirstLabelSystem As XElement, ByVal xSecondLabelSystem As XElement) As XElement
        Dim xEntity As XElement = Nothing

        'if both systems have not been excluded continue
        If xFirstLabelSystem Is Nothing And xSecondLabelSystem Is Nothing Then
            'system not included in either comparison; exit
            Return Nothing 'if the system has not been included in either label, it must have been excluded
        ElseIf xFirstLabelSystem Is Nothing And Not xSecondLabelSystem Is Nothing Then
            ' The isExcluded text is converted with CBool, so the stored value must be convertible
            ' by VB, such as true or false.
            Dim blnSystemExcluded2 As Boolean = CBool(xSecondLabelSystem.Elements("isExcluded").Value)
            If (blnSystemExcluded2 = False) Then
                'added to label two
                xEntity = GetSystemAddedXML(objEntityID, xSecondLabelSystem)
            End If
        ElseIf Not xFirstLabelSystem Is Nothing And Not xSecondLabelSystem Is Nothing Then
            ' Both flags are read up front so the four combinations below can be tested in turn;
            ' exactly one of them matches any pair of Booleans.
            Dim blnSystemExcluded1 As Boolean = CBool(xFirstLabelSystem.Elements("isExcluded").Value)
            Dim blnSystemExcluded2 As Boolean = CBool(xSecondLabelSystem.Elements("isExcluded").Value)

            If blnSystemExcluded1 = True And blnSystemExcluded2 = True Then
                Return Nothing
            ElseIf blnSystemExcluded1 = True And blnSystemExcluded2 = False Then
                'added to label two
                xEntity = GetSystemAddedXML(objEntityID, xSecondLabelSystem)
            ElseIf blnSystemExcluded1 = False And blnSystemExcluded2 = True Then
                'removed from label two
                xEntity = GetSystemDeletedXML(objEntityID, xFirstLabelSystem)
            ElseIf blnSystemExcluded1 = False And blnSystemExcluded2 = False Then
                ' The two-version element carries an empty Change, which SetSystemChangedStatus
                ' later fills in from the entity comparisons.
                xEntity = GetSystemComparisonXML(xFirstLabelSystem, xSecondLabelSystem)
            End If
        End If

        Return xEntity
    End Function

    ''' <summary>
    ''' Writes only Version pos 2, read from the second label's system: Notation from CawsNot, Title
    ''' from PInf/FullClauseTitle, and the last-modified date and user. A source element that is
    ''' missing leaves its target empty.
    ''' </summary>
    Private Shared Function GetSystemAddedXML(ByVal objEntityID As Guid, ByVal xSecondLabelSystem As XElement) As XElement
        Dim xEntity As XElement = <System id=<%= objEntityID.ToString %>>
                                      <Change><%= CHANGE_ADDED_TEXT %></Change>
                                      <Version pos="2">
                                          <Notation><%= xSecondLabelSystem.Elements("CawsNot").Value %></Notation>
                                          <Title><%= xSecondLabelSystem.Elements("PInf").Elements("FullClauseTitle").Value %></Title>
                                          <LastModifiedDate><%= xSecondLabelSystem.Elements("lastModifiedDate").Value %></LastModifiedDate>
                                          <LastModifiedUser><%= xSecondLabelSystem.Elements("lastModifiedUserID").Value %></LastModifiedUser>
                                      </Version>
                                  </System>

        Return xEntity
    End Function

    ''' <summary>
    ''' Mirrors the added builder. Only Version pos 1 is written, taken from the first label, and
    ''' the Change is removed.
    ''' </summary>
    Private Shared Function GetSystemDeletedXML(ByVal objEntityID As Guid, ByVal xFirstLabelSystem As XElement) As XElement
        Dim xEntity As XElement = <System id=<%= objEntityID.ToString %>>
                                      <Change><%= CHANGE_REMOVED_TEXT %></Change>
                                      <Version pos="1">
                                          <Notation><%= xFirstLabelSystem.Elements("CawsNot").Value %></Notation>
                                          <Title><%= xFirstLabelSystem.Elements("PInf").Elements("FullClauseTitle").Value %></Title>
                                          <LastModifiedDate><%= xFirstLabelSystem.Elements("lastModifiedDate").Value %></LastModifiedDate>
                                          <LastModifiedUser><%= xFirstLabelSystem.Elements("lastModifiedUserID").Value %></LastModifiedUser>
                                      </Version>
                                  </System>

        Return xEntity
    End Function

    ''' <summary>
    ''' Builds the two-version System element with an empty Change. The id comes from the first
    ''' system's ID element, so SetSystemChangedStatus can find the element only when that text
    ''' equals the Guid string it searches for.
    ''' </summary>
    Public Shared Function GetSystemComparisonXML(ByVal xFirstLabelSystem As XElement, ByVal xSecondLabelSystem As XElement) As XElement
        Dim xEntity As XElement = <System id=<%= xFirstLabelSystem.Elements("ID").Value %>>
                                      <Change></Change>
                                      <Version pos="1">
                                          <Notation><%= xFirstLabelSystem.Elements("CawsNot").Value %></Notation>
                                          <Title><%= xFirstLabelSystem.Elements("PInf").Elements("FullClauseTitle").Value %></Title>
                                          <LastModifiedDate><%= xFirstLabelSystem.Elements("lastModifiedDate").Value %></LastModifiedDate>
                                          <LastModifiedUser><%= xFirstLabelSystem.Elements("lastModifiedUserID").Value %></LastModifiedUser>
                                      </Version>
                                      <Version pos="2">
                                          <Notation><%= xSecondLabelSystem.Elements("CawsNot").Value %></Notation>
                                          <Title><%= xSecondLabelSystem.Elements("PInf").Elements("FullClauseTitle").Value %></Title>
                                          <LastModifiedDate><%= xSecondLabelSystem.Elements("lastModifiedDate").Value %></LastModifiedDate>
                                          <LastModifiedUser><%= xSecondLabelSystem.Elements("lastModifiedUserID").Value %></LastModifiedUser>
                                      </Version>
                                  </System>

        Return xEntity
    End Function

    ''' <summary>
    ''' Fills in an empty system Change from the entity comparisons nested under it. Any entity
    ''' status other than unchanged makes the system changed; otherwise it is marked unchanged.
    ''' </summary>
    Private Shared Sub SetSystemChangedStatus(ByRef xComparison As XElement, ByVal objEntityID As Guid)
        ' The query yields the Change sequence of the first System whose id attribute equals the
        ' Guid string, or Nothing when there is no such System. Reading or assigning Value on that
        ' sequence acts on its first Change element.
        Dim xPreviousStatus As IEnumerable(Of XElement) = (From s In xComparison.Elements("System")
                                                           Where s.@id = objEntityID.ToString
                                                           Select s.Elements("Change")).FirstOrDefault


        Dim blnFoundAnotherStatus As Boolean = False

        ' Only an empty Change, as written by GetSystemComparisonXML, is resolved here; systems
        ' already marked added or removed keep their status.
        If Not xPreviousStatus Is Nothing AndAlso String.IsNullOrEmpty(xPreviousStatus.Value) Then
            'Get list of all Entities comparisons, regardless of which version they belong to
            Dim lstEntityComparisons As List(Of XElement) = (From e In xComparison.Elements("System").Elements("Comparison")
                                                             Where e.Elements("System").Elements("ID").Value = objEntityID.ToString).ToList

            'Get a list of all changed entity comparisons
            Dim lstEntityChanges As List(Of XElement) = (From c In lstEntityComparisons.Elements("Entities").Elements("Entity").Elements("Change")
                                             Select c).ToList

            ' The loop stops at the first status that is not unchanged, including editedtitle,
            ' parked and unparked. For example, [unchanged, parked] stops at the second item and
            ' the system becomes changed. With no entity Change elements at all, the system is
            ' marked unchanged.
            For Each objChangeElement As XElement In lstEntityChanges
                'loop through entity comparisons until one that has changed is found
                If Not objChangeElement.Value = CHANGE_UNCHANGED_TEXT Then
                    blnFoundAnotherStatus = True
                    Exit For
                End If
            Next

            If blnFoundAnotherStatus = True Then
                '1.1.1 If there is at least one comparison that differs from changed, mark the current worksection/prelim as changed
                xPreviousStatus.Value = CHANGE_CHANGED_TEXT
            Else
                xPreviousStatus.Value = CHANGE_UNCHANGED_TEXT
            End If
        End If
    End Sub

#End Region

#Region "Worksections"
    ''' <summary>
    ''' Builds the WorkSections report. Every worksection under a non-prelim group becomes a
    ''' candidate and is matched by ClassificationItemID against the sections each label has
    ''' entities in. The pair is classified, the entity comparison is nested inside, and the status
    ''' is resolved. Entity content is optionally stripped, and progress is reported after each
    ''' candidate.
    ''' </summary>
    Public Shared Function CompareWorksections(ByVal objSpecification As Specification, ByVal objFirstLabel As Label, ByVal objSecondLabel As Label, ByVal bIncludeEntityContent As Boolean, ByVal dlgReportComparisonProgress As ReportComparisonProgress) As XElement
        ' grab all unique worksections that have entities linked to either label
        Dim blnIncludeEmptyWorksections As Boolean = True
        ' Passing True asks for the sections of non-preliminary entities, the counterpart of the
        ' preliminary-only lists that ComparePrelims gathers.
        Dim lstFirstUniqueWorksections As List(Of ClassificationItem) = GetUniqueListOfWorksectionsInLabel(objFirstLabel, blnIncludeEmptyWorksections)
        Dim lstSecondUniqueWorksections As New List(Of ClassificationItem)
        If Not objSecondLabel Is Nothing Then
            ' When there is no second label this list stays empty, and the lookup below uses
            ' today's sections instead.
            lstSecondUniqueWorksections = GetUniqueListOfWorksectionsInLabel(objSecondLabel, blnIncludeEmptyWorksections)
        End If

        Dim xComparison As XElement = <WorkSections><%= "" %></WorkSections>

        ' collect every worksection that can be compared
        Dim objComparableWorksections As New List(Of ClassificationItem)
        ' Only groups not flagged IsPrelim contribute. Their subgroups' worksections are collected
        ' in group, subgroup, worksection order, which is also the order of the report.
        For Each objGroup As ClassificationItem In objSpecification.GetGroups
            If objGroup.IsPrelim = False Then
                For Each objBranch As ClassificationItem In objGroup.GetSubGroups(True)
                    For Each objWorksection As ClassificationItem In objBranch.GetWorkSections(True)
                        objComparableWorksections.Add(objWorksection)
                    Next objWorksection
                Next objBranch
            End If
        Next objGroup

        ' The progress total is the number of candidate sections; i becomes the 1-based count
        ' passed to the callback after each section.
        Dim intFinished As Integer = objComparableWorksections.Count
        Dim i As Integer = 0
        For Each objWorksection As ClassificationItem In objComparableWorksections
            ' FirstOrDefault yields Nothing when the first label has no entity under this section.
            Dim objFirstWorksection As ClassificationItem = (From ws As ClassificationItem In lstFirstUniqueWorksections
                                            Where ws.ClassificationItemID = objWorksection.ClassificationItemID Select ws).FirstOrDefault
            Dim objSecondWorksection As ClassificationItem = Nothing
            If Not objSecondLabel Is Nothing Then
                objSecondWorksection = (From ws As ClassificationItem In lstSecondUniqueWorksections
                                            Where ws.ClassificationItemID = objWorksection.ClassificationItemID Select ws).FirstOrDefault
            Else
                ' With no second label the right side is today's specification. The lookup then
                ' finds objWorksection itself, so every candidate has a second side.
                objSecondWorksection = (From ws As ClassificationItem In objComparableWorksections
                                        Where ws.ClassificationItemID = objWorksection.ClassificationItemID Select ws).FirstOrDefault
            End If
            ' Nothing here means the section is not reported, for example when it is in neither
            ' label, or only in the first label while a second label is given.
            Dim xWorksection As XElement = CompareWorksectionClassificationItems(objWorksection.ClassificationItemID, objFirstWorksection, objSecondWorksection)
            If Not xWorksection Is Nothing Then
                Dim xEntities As XElement = Nothing
                If Not lstSecondUniqueWorksections Is Nothing Then
                    xEntities = CompareWorksectionRevisionLabels(objSpecification, objWorksection, objFirstLabel, objSecondLabel)
                Else
                    xEntities = CompareWorksectionToRevisionLabel(objSpecification, objWorksection, objFirstLabel)
                End If
                ' The section's entity Comparison becomes a child of the Worksection element,
                ' which is where SetWorksectionChangedStatus looks for it.
                xWorksection.Add(xEntities)
                xComparison.Add(xWorksection)
            End If
            ' Status has to be resolved before entity content is stripped, because it reads the
            ' Entity Change values under this section's Comparison.
            SetWorksectionChangedStatus(xComparison, objWorksection.ClassificationItemID)
            ' Stripping after each section affects only the newest section's entities: earlier
            ' sections were stripped on their own pass, and later ones are not yet in the tree.
            If (bIncludeEntityContent = False) Then
                'remove entity xml
                xComparison.Descendants("Entities").Remove()
            End If
            ' The callback receives the running count, the total and the section title after every
            ' candidate, including candidates that produced no element.
            i += 1
            'record progress
            dlgReportComparisonProgress.Invoke(i, intFinished, String.Format("Worksections: {0}", objWorksection.Title))
        Next

        Return xComparison
    End Function

    ''' <summary>
    ''' Classifies one worksection from its items in each label. Unlike the system and entity
    ''' versions, a section present on both sides is not tested for being excluded on both. Every
    ''' pair except excluded-then-included, including both excluded, gets the two-version element,
    ''' and content is compared later. A section present only in the first label matches no branch
    ''' and returns Nothing.
    ''' </summary>
    Private Shared Function CompareWorksectionClassificationItems(ByVal objWorksectionID As Guid, ByVal objFirstWorksection As ClassificationItem, ByVal objSecondWorksection As ClassificationItem) As XElement
        Dim xEntity As XElement = Nothing

        'if both worksections have not been excluded continue
        If objFirstWorksection Is Nothing And objSecondWorksection Is Nothing Then
            'worksection not included in either comparison; exit
            Return Nothing 'if the worksection has not been included in either label, it must have been excluded
        ElseIf objFirstWorksection Is Nothing And Not objSecondWorksection Is Nothing Then
            ' Excluded is read from the second item, which is today's section when there is no
            ' second label.
            Dim blnWorksectionExcluded2 As Boolean = objSecondWorksection.Excluded
            If (blnWorksectionExcluded2 = False) Then
                'added to label two
                xEntity = GetWorksectionAddedXML(objWorksectionID, objSecondWorksection)
            End If
        ElseIf Not objFirstWorksection Is Nothing And Not objSecondWorksection Is Nothing Then
            Dim blnWorksectionExcluded1 As Boolean = objFirstWorksection.Excluded
            Dim blnWorksectionExcluded2 As Boolean = objSecondWorksection.Excluded

            ' NOTE: We are doing this comparison in a sped-up way
            ' If the section is in both labels, don't bother to analyze the content here. Content comparison is handled later
            If blnWorksectionExcluded1 = True And blnWorksectionExcluded2 = False Then
                'added to label two
                xEntity = GetWorksectionAddedXML(objWorksectionID, objSecondWorksection)
            Else
                ' This element has an empty Change, which SetWorksectionChangedStatus resolves
                ' from the entity results.
                xEntity = GetWorksectionComparisonXML(objFirstWorksection, objSecondWorksection)
            End If
        End If

        Return xEntity
    End Function

    ''' <summary>
    ''' Writes only Version pos 2, using the second item's CAWSNotation and Title. The last-modified
    ''' elements are always written empty in this builder.
    ''' </summary>
    Private Shared Function GetWorksectionAddedXML(ByVal objWorksectionID As Guid, ByVal objSecondWorksection As ClassificationItem) As XElement
        Dim xEntity As XElement = <Worksection id=<%= objWorksectionID.ToString %>>
                                      <Change><%= CHANGE_ADDED_TEXT %></Change>
                                      <Version pos="2">
                                          <Notation><%= objSecondWorksection.CAWSNotation %></Notation>
                                          <Title><%= objSecondWorksection.Title %></Title>
                                          <LastModifiedDate></LastModifiedDate>
                                          <LastModifiedUser></LastModifiedUser>
                                      </Version>
                                  </Worksection>

        Return xEntity
    End Function

    ''' <summary>
    ''' The id is taken from the first item's ClassificationItemID, which is the value
    ''' SetWorksectionChangedStatus compares against. Both versions' last-modified elements are
    ''' written empty.
    ''' </summary>
    Public Shared Function GetWorksectionComparisonXML(ByVal objFirstWorksection As ClassificationItem, ByVal objSecondWorksection As ClassificationItem) As XElement
        Dim xEntity As XElement = <Worksection id=<%= objFirstWorksection.ClassificationItemID.ToString %>>
                                      <Change></Change>
                                      <Version pos="1">
                                          <Notation><%= objFirstWorksection.CAWSNotation %></Notation>
                                          <Title><%= objFirstWorksection.Title %></Title>
                                          <LastModifiedDate></LastModifiedDate>
                                          <LastModifiedUser></LastModifiedUser>
                                      </Version>
                                      <Version pos="2">
                                          <Notation><%= objSecondWorksection.CAWSNotation %></Notation>
                                          <Title><%= objSecondWorksection.Title %></Title>
                                          <LastModifiedDate></LastModifiedDate>
                                          <LastModifiedUser></LastModifiedUser>
                                      </Version>
                                  </Worksection>

        Return xEntity
    End Function

    ''' <summary>
    ''' Resolves an empty worksection Change from its entity results, with one extra outcome
    ''' compared with systems: if every entity status is removed, the section is marked removed.
    ''' Otherwise any status other than unchanged marks it changed, and anything else marks it
    ''' unchanged.
    ''' </summary>
    Private Shared Sub SetWorksectionChangedStatus(ByRef xComparison As XElement, ByVal objWorksectionID As Guid)
        Dim xPreviousStatus As IEnumerable(Of XElement) = (From s In xComparison.Elements("Worksection")
                                                           Where s.@id = objWorksectionID.ToString
                                                           Select s.Elements("Change")).FirstOrDefault

        Dim blnFoundAnotherStatus As Boolean = False
        ' This flag starts True and stays True only while every Change seen is removed. An empty
        ' list leaves it True, so a section with no entity Change elements is reported as removed.
        Dim blnIsStillRemoved As Boolean = True
        ' Sections already marked added by GetWorksectionAddedXML are skipped because their Change
        ' is not empty.
        If Not xPreviousStatus Is Nothing AndAlso String.IsNullOrEmpty(xPreviousStatus.Value) Then
            'Get list of all Entities comparisons, regardless of which version they belong to
            Dim lstEntityComparisons As List(Of XElement) = (From e In xComparison.Elements("Worksection").Elements("Comparison")
                                                             Where e.Elements("Worksection").Elements("ID").Value = objWorksectionID.ToString).ToList

            'Get a list of all changed entity comparisons
            Dim lstEntityChanges As List(Of XElement) = (From c In lstEntityComparisons.Elements("Entities").Elements("Entity").Elements("Change")
                                             Select c).ToList

            ' Worked cases: [removed, removed] gives removed; [removed, unchanged] gives changed,
            ' because the first value already counts as a change; [unchanged, added] gives
            ' changed; [unchanged, unchanged] gives unchanged.
            For Each objChangeElement As XElement In lstEntityChanges
                'Step 1: Check if Every enity is Removed
                If blnIsStillRemoved = True AndAlso objChangeElement.Value = CHANGE_REMOVED_TEXT Then
                    'Do nothing until it proves otherwise
                Else
                    blnIsStillRemoved = False
                End If

                'loop through entity comparisons until one that has changed is found
                If Not objChangeElement.Value = CHANGE_UNCHANGED_TEXT Then
                    blnFoundAnotherStatus = True
                    ' The loop may stop only once both facts are known: a value other than
                    ' unchanged has been seen, and the all-removed run has been broken. A leading
                    ' run of removed values therefore keeps it going.
                    If blnIsStillRemoved = False Then
                        Exit For
                    End If
                End If
            Next

            ' The removed test comes first, so an all-removed section is not reported as changed
            ' even though removed is not unchanged.
            If blnIsStillRemoved = True Then
                xPreviousStatus.Value = CHANGE_REMOVED_TEXT
            ElseIf blnFoundAnotherStatus = True Then
                '1.1.1 If there is at least one comparison that differs from changed, mark the current worksection/prelim as changed
                xPreviousStatus.Value = CHANGE_CHANGED_TEXT
            Else
                xPreviousStatus.Value = CHANGE_UNCHANGED_TEXT
            End If
        End If
    End Sub
#End Region

#Region "Prelims"
    ''' <summary>
    ''' Builds the Prelims report the same way as CompareWorksections. The candidates are
    ''' worksections under groups flagged IsPrelimOrEditableWorksection, and each label's sections
    ''' come from its preliminary entities only.
    ''' </summary>
    Public Shared Function ComparePrelims(ByVal objSpecification As Specification, ByVal objFirstLabel As Label, ByVal objSecondLabel As Label, ByVal bIncludeEntityContent As Boolean, ByVal dlgReportComparisonProgress As ReportComparisonProgress) As XElement
        ' grab all unique worksections that have entities linked to either label
        Dim lstFirstUniqueWorksections As List(Of ClassificationItem) = GetUniqueListOfWorksectionsInLabel(objFirstLabel)
        Dim lstSecondUniqueWorksections As New List(Of ClassificationItem)
        If Not objSecondLabel Is Nothing Then
            ' Calling without the optional argument leaves IncludeAllWorksections False, so both
            ' lists hold only sections reached from Preliminary entities.
            lstSecondUniqueWorksections = GetUniqueListOfWorksectionsInLabel(objSecondLabel)
        End If

        Dim xComparison As XElement = <Prelims><%= "" %></Prelims>

        ' collect every prelim that can be compared
        Dim objComparableWorksections As New List(Of ClassificationItem)
        For Each objGroup As ClassificationItem In objSpecification.GetGroups
            ' Candidates are collected in group, subgroup, worksection order, which sets the order
            ' of Prelim elements in the report.
            If objGroup.IsPrelimOrEditableWorksection = True Then
                For Each objBranch As ClassificationItem In objGroup.GetSubGroups(True)
                    For Each objWorksection As ClassificationItem In objBranch.GetWorkSections(True)
                        objComparableWorksections.Add(objWorksection)
                    Next objWorksection
                Next objBranch
            End If
        Next objGroup

        Dim intFinished As Integer = objComparableWorksections.Count
        Dim i As Integer = 0
        For Each objWorksection As ClassificationItem In objComparableWorksections
            Dim objFirstWorksection As ClassificationItem = (From ws As ClassificationItem In lstFirstUniqueWorksections
                                            Where ws.ClassificationItemID = objWorksection.ClassificationItemID Select ws).FirstOrDefault
            Dim objSecondWorksection As ClassificationItem = Nothing
            If Not objSecondLabel Is Nothing Then
                objSecondWorksection = (From ws As ClassificationItem In lstSecondUniqueWorksections
                                            Where ws.ClassificationItemID = objWorksection.ClassificationItemID Select ws).FirstOrDefault
            Else
                ' With no second label the right side is the candidate itself, so each candidate
                ' has a today version.
                objSecondWorksection = (From ws As ClassificationItem In objComparableWorksections
                                        Where ws.ClassificationItemID = objWorksection.ClassificationItemID Select ws).FirstOrDefault
            End If
            ' Nothing is returned when the prelim is absent from both lists, or present only in
            ' the first while a second label is given.
            Dim xWorksection As XElement = ComparePrelimClassificationItems(objWorksection.ClassificationItemID, objFirstWorksection, objSecondWorksection)
            If Not xWorksection Is Nothing Then
                Dim xEntities As XElement = Nothing
                If Not lstSecondUniqueWorksections Is Nothing Then
                    xEntities = ComparePrelimRevisionLabels(objSpecification, objWorksection, objFirstLabel, objSecondLabel)
                Else
                    xEntities = ComparePrelimToRevisionLabel(objSpecification, objWorksection, objFirstLabel)
                End If
                xWorksection.Add(xEntities)
                xComparison.Add(xWorksection)
            End If
            ' Status is resolved before entity content can be stripped, for the same reason as in
            ' CompareWorksections.
            SetPrelimChangedStatus(xComparison, objWorksection.ClassificationItemID)
            If (bIncludeEntityContent = False) Then
                'remove entity xml
                xComparison.Descendants("Entities").Remove()
            End If
            ' The progress text uses the same Worksections prefix as CompareWorksections.
            i += 1
            'record progress
            dlgReportComparisonProgress.Invoke(i, intFinished, String.Format("Worksections: {0}", objWorksection.Title))
        Next

        Return xComparison
    End Function

    ''' <summary>
    ''' Returns a list of Worksections, as Classification Items, that entities have been linked to on the provided label.
    ''' </summary>
    ''' <param name="objLabel"></param>
    ''' <param name="IncludeAllWorksections">True returns the worksections of non-preliminary entities; False returns those of preliminary entities.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetUniqueListOfWorksectionsInLabel(ByVal objLabel As Label, Optional ByVal IncludeAllWorksections As Boolean = False) As List(Of ClassificationItem)
        ' Walks the label's entity links and keeps, for each one, the parent of the entity's
        ' primary classification item. The list is de-duplicated by ClassificationItemID and kept
        ' in first-seen order. A Nothing label yields an empty list rather than Nothing.
        Dim lstUniqueWorksections As New List(Of ClassificationItem)
        If Not objLabel Is Nothing Then
            Try
                Dim lstValidEntityLinks As List(Of LabelLinkInfo) = Nothing

                If IncludeAllWorksections = True Then
                    ' Links with no entity are dropped here. The flag then selects either every
                    ' non-Preliminary entity type or only Preliminary entities.
                    lstValidEntityLinks = (From objEntityLink As LabelLinkInfo In objLabel.Entities
                                           Where Not objEntityLink.EntityLink Is Nothing AndAlso Not objEntityLink.EntityLink.Type = Entity.enumEntityType.Preliminary).ToList
                Else
                    lstValidEntityLinks = (From objEntityLink As LabelLinkInfo In objLabel.Entities
                                           Where Not objEntityLink.EntityLink Is Nothing AndAlso objEntityLink.EntityLink.Type = Entity.enumEntityType.Preliminary).ToList
                End If

                For Each objLinkInfo As LabelLinkInfo In lstValidEntityLinks
                    Dim objParentSection As ClassificationItem = Nothing
                    With objLinkInfo
                        If .EntityLink Is Nothing Then
                            'entity not found for some reason. Move on
                            Continue For
                        End If
                        ' An entity with no primary item, or whose primary item has no parent, has
                        ' no section to report and is skipped.
                        If .EntityLink.PrimaryClassificationItem Is Nothing OrElse .EntityLink.PrimaryClassificationItem.ParentClassificationItem Is Nothing Then
                            'no worksection
                            Continue For
                        End If
                        objParentSection = .EntityLink.PrimaryClassificationItem.ParentClassificationItem
                    End With
                    Dim blnAdd As Boolean = True
                    ' The duplicate check is a linear scan of the sections found so far. For
                    ' example, three links whose entities share a parent add that section once.
                    For Each objExistingSection As ClassificationItem In lstUniqueWorksections
                        If objExistingSection.ClassificationItemID = objParentSection.ClassificationItemID Then
                            blnAdd = False
                            Exit For
                        End If
                    Next
                    If blnAdd = True Then
                        lstUniqueWorksections.Add(objParentSection)
                    End If
                Next

            Catch ex As Exception
                Throw
            End Try
        End If

        Return lstUniqueWorksections
    End Function

    ''' <summary>
    ''' The prelim counterpart of CompareWorksectionClassificationItems, with the same rules.
    ''' Excluded-then-included gives added; any other pair present on both sides gives the
    ''' two-version element; a prelim present only in the first list returns Nothing.
    ''' </summary>
    Private Shared Function ComparePrelimClassificationItems(ByVal objPrelimID As Guid, ByVal objFirstWorksection As ClassificationItem, ByVal objSecondWorksection As ClassificationItem) As XElement
        Dim xEntity As XElement = Nothing

        'if both prelims have not been excluded continue
        If objFirstWorksection Is Nothing And objSecondWorksection Is Nothing Then
            'prelim not included in either comparison; exit
            Return Nothing 'if the prelim has not been included in either label, it must have been excluded
        ElseIf objFirstWorksection Is Nothing And Not objSecondWorksection Is Nothing Then
            Dim blnWorksectionExcluded2 As Boolean = objSecondWorksection.Excluded
            If (blnWorksectionExcluded2 = False) Then
                'added to label two
                xEntity = GetPrelimAddedXML(objPrelimID, objSecondWorksection)
            End If
        ElseIf Not objFirstWorksection Is Nothing And Not objSecondWorksection Is Nothing Then
            Dim blnWorksectionExcluded1 As Boolean = objFirstWorksection.Excluded
            Dim blnWorksectionExcluded2 As Boolean = objSecondWorksection.Excluded

            ' NOTE: We are doing this comparison in a sped-up way
            ' If the section is in both labels, don't bother to analyze the content here. Content comparison is handled later
            If blnWorksectionExcluded1 = True And blnWorksectionExcluded2 = False Then
                'added to label two
                xEntity = GetPrelimAddedXML(objPrelimID, objSecondWorksection)
            Else
                xEntity = GetPrelimComparisonXML(objFirstWorksection, objSecondWorksection)
            End If
        End If

        Return xEntity
    End Function

    ''' <summary>
    ''' Writes only Version pos 2 with the item's CAWSNotation and Title. The last-modified elements
    ''' are always empty.
    ''' </summary>
    Private Shared Function GetPrelimAddedXML(ByVal objPrelimID As Guid, ByVal objSecondWorksection As ClassificationItem) As XElement
        Dim xEntity As XElement = <Prelim id=<%= objPrelimID.ToString %>>
                                    <Change><%= CHANGE_ADDED_TEXT %></Change>
                                    <Version pos="2">
                                        <Notation><%= objSecondWorksection.CAWSNotation %></Notation>
                                        <Title><%= objSecondWorksection.Title %></Title>
                                        <LastModifiedDate></LastModifiedDate>
                                        <LastModifiedUser></LastModifiedUser>
                                    </Version>
                                  </Prelim>

        Return xEntity
    End Function

    Private Shared Function GetPrelimDeletedXML(ByVal objPrelimID As Guid, ByVal objFirstWorksection As ClassificationItem) As XElement
        Dim xEntity As XElement = <Prelim id=<%= objPrelimID.ToString %>>
                                    <Change><%= CHANGE_REMOVED_TEXT %></Change>
                                    <Version pos="1">
                                        <Notation><%= objFirstWorksection.CAWSNotation %></Notation>
                                        <Title><%= objFirstWorksection.Title %></Title>
                                        <LastModifiedDate></LastModifiedDate>
                                        <LastModifiedUser></LastModifiedUser>
                                    </Version>
                                  </Prelim>

        Return xEntity
    End Function

    ''' <summary>
    ''' The two-version Prelim element. Its id is the first item's ClassificationItemID and its
    ''' Change is empty, to be resolved by SetPrelimChangedStatus.
    ''' </summary>
    Public Shared Function GetPrelimComparisonXML(ByVal objFirstWorksection As ClassificationItem, ByVal objSecondWorksection As ClassificationItem) As XElement
        Dim xEntity As XElement = <Prelim id=<%= objFirstWorksection.ClassificationItemID.ToString %>>
                                      <Change></Change>
                                      <Version pos="1">
                                          <Notation><%= objFirstWorksection.CAWSNotation %></Notation>
                                          <Title><%= objFirstWorksection.Title %></Title>
                                          <LastModifiedDate></LastModifiedDate>
                                          <LastModifiedUser></LastModifiedUser>
                                      </Version>
                                      <Version pos="2">
                                          <Notation><%= objSecondWorksection.CAWSNotation %></Notation>
                                          <Title><%= objSecondWorksection.Title %></Title>
                                          <LastModifiedDate></LastModifiedDate>
                                          <LastModifiedUser></LastModifiedUser>
                                      </Version>
                                  </Prelim>

        Return xEntity
    End Function

    ''' <summary>
    ''' Resolves an empty Prelim Change from the entity Change values under its Comparison, using
    ''' the same rules as worksections: all removed gives removed, any other non-unchanged value
    ''' gives changed, and anything else gives unchanged.
    ''' </summary>
    Private Shared Sub SetPrelimChangedStatus(ByRef xComparison As XElement, ByVal objPrelimID As Guid)
        Dim xPreviousStatus As IEnumerable(Of XElement) = (From s In xComparison.Elements("Prelim")
                                                           Where s.@id = objPrelimID.ToString
                                                           Select s.Elements("Change")).FirstOrDefault


        Dim blnFoundAnotherStatus As Boolean = False
        Dim blnIsStillRemoved As Boolean = True
        ' Prelims already carrying added are left as they are; only the empty Change from
        ' GetPrelimComparisonXML is resolved.
        If Not xPreviousStatus Is Nothing AndAlso String.IsNullOrEmpty(xPreviousStatus.Value) Then
            'Get list of all Entities comparisons, regardless of which version they belong to
            Dim lstEntityComparisons As List(Of XElement) = (From e In xComparison.Elements("Prelim").Elements("Comparison")
                                                             Where e.Elements("Prelim").Elements("ID").Value = objPrelimID.ToString).ToList

            'Get a list of all changed entity comparisons
            Dim lstEntityChanges As List(Of XElement) = (From c In lstEntityComparisons.Elements("Entities").Elements("Entity").Elements("Change")
                                             Select c).ToList

            ' For example, [removed, parked] clears the removed flag at parked and the loop exits,
            ' giving changed. An empty list gives removed.
            For Each objChangeElement As XElement In lstEntityChanges
                'Step 1: Check if Every enity is Removed
                If blnIsStillRemoved = True AndAlso objChangeElement.Value = CHANGE_REMOVED_TEXT Then
                    'Do nothing until it proves otherwise
                Else
                    blnIsStillRemoved = False
                End If

                'loop through entity comparisons until one that has changed is found
                If Not objChangeElement.Value = CHANGE_UNCHANGED_TEXT Then
                    blnFoundAnotherStatus = True
                    If blnIsStillRemoved = False Then
                        Exit For
                    End If
                End If
            Next

            If blnIsStillRemoved = True Then
                xPreviousStatus.Value = CHANGE_REMOVED_TEXT
            ElseIf blnFoundAnotherStatus = True Then
                '1.1.1 If there is at least one comparison that differs from changed, mark the current worksection/prelim as changed
                xPreviousStatus.Value = CHANGE_CHANGED_TEXT
            Else
                xPreviousStatus.Value = CHANGE_UNCHANGED_TEXT
            End If
        End If
    End Sub

#End Region

#Region "Worksection to Label"
    ''' <summary>
    ''' Returns a comparison of entities on the given worksection between the provided labels.
    ''' The "right" version will always be "today"
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="objWorksection"></param>
    ''' <param name="objLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CompareWorksectionToRevisionLabel(ByVal objSpecification As Specification, ByVal objWorksection As ClassificationItem, ByVal objLabel As Label) As XElement
        Try
            ' The Comparison is built in a fixed child order: section header, Labels, Entities,
            ' then Summary. AddChangeSummary must run last because it counts the Entities already
            ' added.
            Dim xComparison As XElement = GetWorksectionComparisonRoot(objWorksection)
            ' With a single label, Labels gets pos 1 for that label and a pos 2 marked as today.
            xComparison.Add(GetLabelInfoXML(objLabel))
            ' Leaving the second label out makes CompareEntities compare against the section's
            ' current revision XML.
            xComparison.Add(CompareEntities(objSpecification, objWorksection, objLabel))
            AddChangeSummary(xComparison)
            Return xComparison
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "In-between Worksection Labels"
    ''' <summary>
    ''' Returns a comparison of entities on the given worksection between the provided labels.
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="objWorksection"></param>
    ''' <param name="objFirstLabel"></param>
    ''' <param name="objSecondLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CompareWorksectionRevisionLabels(ByVal objSpecification As Specification, ByVal objWorksection As ClassificationItem, ByVal objFirstLabel As Label, ByVal objSecondLabel As Label) As XElement
        Try
            ' Same assembly as the one-label form, but both Labels entries describe real labels.
            Dim xComparison As XElement = GetWorksectionComparisonRoot(objWorksection)
            xComparison.Add(GetLabelInfoXML(objFirstLabel, objSecondLabel))
            ' Both labels are passed, so the right side comes from the second label's stored
            ' entity bodies rather than the current XML.
            xComparison.Add(CompareEntities(objSpecification, objWorksection, objFirstLabel, objSecondLabel))
            AddChangeSummary(xComparison)
            Return xComparison
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The ID element gets the Guid's text form, which the status routines compare with the Guid's
    ''' ToString. The Title is copied for display.
    ''' </summary>
    Private Shared Function GetWorksectionComparisonRoot(ByVal objPrelim As ClassificationItem) As XElement
        Dim xComparison As XElement = <Comparison><%= "" %>
                                          <Worksection>
                                              <ID><%= objPrelim.ClassificationItemID %></ID>
                                              <Title><%= objPrelim.Title %></Title>
                                          </Worksection>
                                      </Comparison>
        Return xComparison
    End Function
#End Region

#Region "Prelim to label"
    ''' <summary>
    ''' Returns a comparison of entities on the given prelim between the provided labels.
    ''' The "right" version will always be "today"
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="objPrelim"></param>
    ''' <param name="objLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ComparePrelimToRevisionLabel(ByVal objSpecification As Specification, ByVal objPrelim As ClassificationItem, ByVal objLabel As Label) As XElement
        Try
            ' Built in the same order as the worksection form, with Summary added last so it can
            ' count the Entities.
            Dim xComparison As XElement = GetPrelimComparisonRoot(objPrelim)
            xComparison.Add(GetLabelInfoXML(objLabel))
            xComparison.Add(CompareEntities(objSpecification, objPrelim, objLabel))
            AddChangeSummary(xComparison)
            Return xComparison
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a comparison of entities on the given prelim between the provided labels.
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="objPrelim"></param>
    ''' <param name="objFirstLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ComparePrelimRevisionLabels(ByVal objSpecification As Specification, ByVal objPrelim As ClassificationItem, ByVal objFirstLabel As Label, ByVal objSecondLabel As Label) As XElement
        Try
            ' With two labels, entity bodies on both sides come from stored label links.
            Dim xComparison As XElement = GetPrelimComparisonRoot(objPrelim)
            xComparison.Add(GetLabelInfoXML(objFirstLabel, objSecondLabel))
            xComparison.Add(CompareEntities(objSpecification, objPrelim, objFirstLabel, objSecondLabel))
            AddChangeSummary(xComparison)
            Return xComparison
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Gets the base comparison xml that is used for generating comparison reports.
    ''' </summary>
    ''' <param name="objPrelim"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetPrelimComparisonRoot(ByVal objPrelim As ClassificationItem) As XElement
        ' Same shape as the worksection root but under a Prelim element, which is the path
        ' SetPrelimChangedStatus filters on.
        Dim xComparison As XElement = <Comparison><%= "" %>
                                          <Prelim>
                                              <ID><%= objPrelim.ClassificationItemID %></ID>
                                              <Title><%= objPrelim.Title %></Title>
                                          </Prelim>
                                      </Comparison>
        Return xComparison
    End Function
#End Region

#Region "System to Label"
    ''' <summary>
    ''' Returns a comparison of entities on the given system between the provided labels.
    ''' The "right" version will always be "today"
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="objSystem"></param>
    ''' <param name="objLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CompareSystemToRevisionLabel(ByVal objSpecification As Specification, ByVal objSystem As SystemEntity, ByVal objLabel As Label) As XElement
        Try
            ' The system form builds the same report under a System header, with the entity list
            ' taken from the system's revision XML.
            Dim xComparison As XElement = GetSystemComparisonRoot(objSystem)
            xComparison.Add(GetLabelInfoXML(objLabel))
            xComparison.Add(CompareEntities(objSpecification, objSystem, objLabel))
            AddChangeSummary(xComparison)
            Return xComparison
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a comparison of entities on the given system between the provided labels.
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="objSystem"></param>
    ''' <param name="objFirstLabel"></param>
    ''' <param name="objSecondLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CompareSystemRevisionLabels(ByVal objSpecification As Specification, ByVal objSystem As SystemEntity, ByVal objFirstLabel As Label, ByVal objSecondLabel As Label) As XElement
        Try
            ' Both sides are label snapshots; Labels gets a pos 1 and a pos 2 entry with label
            ' ids.
            Dim xComparison As XElement = GetSystemComparisonRoot(objSystem)
            xComparison.Add(GetLabelInfoXML(objFirstLabel, objSecondLabel))
            xComparison.Add(CompareEntities(objSpecification, objSystem, objFirstLabel, objSecondLabel))
            AddChangeSummary(xComparison)
            Return xComparison
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Shared Function GetSystemComparisonRoot(ByVal objSystem As SystemEntity) As XElement
        ' The ID is the system's EntityID and the Title is ClauseTitleFull, matching the System/ID
        ' path that SetSystemChangedStatus filters on.
        Dim xComparison As XElement = <Comparison><%= "" %>
                                          <System>
                                              <ID><%= objSystem.EntityID %></ID>
                                              <Title><%= objSystem.ClauseTitleFull %></Title>
                                          </System>
                                      </Comparison>
        Return xComparison
    End Function
#End Region

#Region "Entities"
    Public Shared Function CompareEntities(ByVal objSpecification As Specification, ByVal objPrelim As ClassificationItem, ByVal objFirstLabel As Label, Optional ByVal objSecondLabel As Label = Nothing) As XElement
        ' Every Ent element anywhere under the section's revision document is treated as an entity
        ' of this section, including nested ones.
        Dim xRevisionWSXML As XDocument = objPrelim.GetWorksectionXMLForRevision
        Dim lstWSEntities As List(Of XElement) = (From e In xRevisionWSXML.Root.Descendants("Ent") Select e).ToList
        Return CompareEntities(objSpecification, lstWSEntities, objFirstLabel, objSecondLabel)
    End Function

    Public Shared Function CompareEntities(ByVal objSpecification As Specification, ByVal objSystem As SystemEntity, ByVal objFirstLabel As Label, Optional ByVal objSecondLabel As Label = Nothing) As XElement
        Dim xRevisionSystemXML As XDocument = objSystem.GetSystemXMLForRevision
        ' For systems only Ents/Ents/Ent directly under the root is read, so Ent elements placed
        ' elsewhere in the system XML are not compared.
        Dim lstSystemEntities As List(Of XElement) = (From e In xRevisionSystemXML.Root.Elements("Ents").Elements("Ents").Elements("Ent") Select e).ToList
        Return CompareEntities(objSpecification, lstSystemEntities, objFirstLabel, objSecondLabel)
    End Function

    ''' <summary>
    ''' Describes the compared labels: pos 1 is always the first label. Pos 2 is either the second
    ''' label, with the same fields and id, or a today entry with istoday set to true and only the
    ''' Today text.
    ''' </summary>
    Private Shared Function GetLabelInfoXML(ByVal objFirstLabel As Label, Optional ByVal objSecondLabel As Label = Nothing) As XElement
        Dim xLabelInfo As XElement = <Labels><%= "" %>
                                         <Label pos="1" id=<%= objFirstLabel.LabelID %>>
                                             <LabelText><%= objFirstLabel.bdy %></LabelText>
                                             <Reason><%= objFirstLabel.Reason %></Reason>
                                             <Prefix><%= objFirstLabel.Prefix %></Prefix>
                                             <DateCreated><%= objFirstLabel.DateCreated %></DateCreated>
                                             <CreatedBy><%= objFirstLabel.CreatedUserID %></CreatedBy>
                                         </Label>
                                     </Labels>

        If Not objSecondLabel Is Nothing Then
            xLabelInfo.Add(<Label pos="2" id=<%= objSecondLabel.LabelID %>>
                               <LabelText><%= objSecondLabel.bdy %></LabelText>
                               <Reason><%= objSecondLabel.Reason %></Reason>
                               <Prefix><%= objSecondLabel.Prefix %></Prefix>
                               <DateCreated><%= objSecondLabel.DateCreated %></DateCreated>
                               <CreatedBy><%= objSecondLabel.CreatedUserID %></CreatedBy>
                           </Label>)
        Else
            ' The today entry carries no id, reason, prefix or dates, so a consumer must check
            ' istoday before reading those fields.
            xLabelInfo.Add(<Label pos="2" istoday="true">
                               <LabelText><%= TODAY_LABEL_TEXT %></LabelText>
                           </Label>)
        End If


        Return xLabelInfo
    End Function

    ''' <summary>
    ''' Appends a Summary counting entity statuses and the change attributes placed on keywords and
    ''' values. For example, 2 entities added and 1 entity changed, with 3 keywords changed and 1
    ''' value added inside it, give ClauseAdded 2, ClauseChanged 1, Added 3 and Changed 3.
    ''' </summary>
    Private Shared Sub AddChangeSummary(ByRef xComparison As XElement)
        ' Entity-level counts compare Change text against literal strings, not the constants, so
        ' these must stay equal to the values the builders write.
        Dim intEntityAdditions As Integer = (From e In xComparison.Elements("Entities").Elements("Entity").Elements("Change")
                                             Where e.Value = "added"
                                             Select e).Count
        Dim intEntityChanges As Integer = (From e In xComparison.Elements("Entities").Elements("Entity").Elements("Change")
                                           Where e.Value = "changed"
                                           Select e).Count
        Dim intEntityDeletions As Integer = (From e In xComparison.Elements("Entities").Elements("Entity").Elements("Change")
                                             Where e.Value = "removed"
                                             Select e).Count

        Dim intEntityParked As Integer = (From e In xComparison.Elements("Entities").Elements("Entity").Elements("Change")
                                             Where e.Value = "parked"
                                             Select e).Count

        Dim intEntityUnparked As Integer = (From e In xComparison.Elements("Entities").Elements("Entity").Elements("Change")
                                           Where e.Value = "unparked"
                                           Select e).Count
        ' count all the paragraph/table changes and keywords
        Dim lstEntityVersions As List(Of XElement) = (From e In xComparison.Elements("Entities").Elements("Entity").Elements("Version")
                                                      Where e.@pos = "2" Select e).ToList
        ' Descendants finds Pr elements at any depth, so keywords nested inside other keyword
        ' values are counted too.
        Dim intKeywordsAdded As Integer = (From p In lstEntityVersions.Descendants("Pr")
                                            Where p.@change = CHANGE_ADDED_TEXT
                                            Select p).Count
        Dim intKeywordsChanged As Integer = (From p In lstEntityVersions.Descendants("Pr")
                                            Where p.@change = CHANGE_CHANGED_TEXT
                                            Select p).Count
        Dim intKeywordsRemoved As Integer = (From p In lstEntityVersions.Descendants("Pr")
                                            Where p.@change = CHANGE_REMOVED_TEXT
                                            Select p).Count
        Dim intKeywordsParked As Integer = (From p In lstEntityVersions.Descendants("Pr")
                                            Where p.@change = CHANGE_PARKED_TEXT
                                            Select p).Count
        Dim intKeywordsUnparked As Integer = (From p In lstEntityVersions.Descendants("Pr")
                                            Where p.@change = CHANGE_UNPARKED_TEXT
                                            Select p).Count

        ' Value marks sit on Txt elements under a keyword's PrV, where InsertChangesInlineXML and
        ' CompareKeywordValues place them.
        Dim intKeywordValuesAdded As Integer = (From pv In lstEntityVersions.Descendants("Pr").Elements("PrV").Elements("Txt")
                                                Where pv.@change = CHANGE_ADDED_TEXT
                                                Select pv).Count
        Dim intKeywordValuesChanged As Integer = (From pv In lstEntityVersions.Descendants("Pr").Elements("PrV").Elements("Txt")
                                                Where pv.@change = CHANGE_CHANGED_TEXT
                                                Select pv).Count
        Dim intKeywordValuesRemoved As Integer = (From pv In lstEntityVersions.Descendants("Pr").Elements("PrV").Elements("Txt")
                                                Where pv.@change = CHANGE_REMOVED_TEXT
                                                Select pv).Count

        ' combine the clause, keyword and keyword value counts into totals
        Dim intTotalAdditions As Integer = intEntityAdditions + intKeywordsAdded + intKeywordValuesAdded
        ' The Changed total leaves out intEntityChanges. Clause-level changes appear only as
        ' ClauseChanged, while Changed counts keywords and values marked changed.
        Dim intTotalChanges As Integer = intKeywordsChanged + intKeywordValuesChanged
        Dim intTotalDeletions As Integer = intEntityDeletions + intKeywordsRemoved + intKeywordValuesRemoved
        Dim intTotalParked As Integer = intEntityParked + intKeywordsParked
        Dim intTotalUnparked As Integer = intEntityUnparked + intKeywordsUnparked

        ' Each element below is written only when its count is above zero, so a missing element
        ' means zero.
        Dim xSummary As XElement = <Summary><%= "" %></Summary>
        If (intEntityAdditions > 0) Then
            xSummary.Add(<ClauseAdded><%= intEntityAdditions %></ClauseAdded>)
        End If

        If (intEntityChanges > 0) Then
            xSummary.Add(<ClauseChanged><%= intEntityChanges %></ClauseChanged>)
        End If

        If (intEntityDeletions > 0) Then
            xSummary.Add(<ClauseRemoved><%= intEntityDeletions %></ClauseRemoved>)
        End If

        If (intEntityParked > 0) Then
            xSummary.Add(<ClauseParked><%= intEntityParked %></ClauseParked>)
        End If

        If (intEntityUnparked > 0) Then
            xSummary.Add(<ClauseUnparked><%= intEntityUnparked %></ClauseUnparked>)
        End If

        If (intTotalAdditions > 0) Then
            xSummary.Add(<Added><%= intTotalAdditions %></Added>)
        End If

        If (intTotalChanges > 0) Then
            xSummary.Add(<Changed><%= intTotalChanges %></Changed>)
        End If

        If (intTotalDeletions > 0) Then
            xSummary.Add(<Removed><%= intTotalDeletions %></Removed>)
        End If

        If (intTotalParked > 0) Then
            xSummary.Add(<Parked><%= intTotalParked %></Parked>)
        End If

        If (intTotalUnparked > 0) Then
            xSummary.Add(<Unparked><%= intTotalUnparked %></Unparked>)
        End If
        xComparison.Add(xSummary)
    End Sub

    ''' <summary>
    ''' Compares the provided Entity on one candidate to that of the other.
    ''' </summary>
    ''' <param name="objSpecification"></param>
    ''' <param name="lstEntitiesXML"></param>
    ''' <param name="objFirstLabel"></param>
    ''' <param name="objSecondLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CompareEntities(ByVal objSpecification As Specification, ByVal lstEntitiesXML As List(Of XElement), ByVal objFirstLabel As Label, Optional ByVal objSecondLabel As Label = Nothing) As XElement
        ' The ID list decides which entities are reported and in what order: only entities in the
        ' current revision XML, in document order. Guid.Parse throws if any ID text is not a valid
        ' Guid.
        Dim lstEntityIDs As New List(Of Guid)
        For Each s As XElement In lstEntitiesXML
            lstEntityIDs.Add(Guid.Parse(s.Elements("ID").Value))
        Next

        ' Every entity linked to the first label is parsed from its BodyXML. A body that is not a
        ' single well-formed element makes XElement.Parse throw, which ends the whole comparison.
        Dim lstOriginalClauses As List(Of LabelLinkInfo) = (From objLink As LabelLinkInfo In objFirstLabel.Entities Select objLink).ToList
        Dim lstRevisedClauses As List(Of XElement) = New List(Of XElement)
        For Each objClause As LabelLinkInfo In lstOriginalClauses
            lstRevisedClauses.Add(XElement.Parse(objClause.BodyXML))
        Next

        Dim lstOriginalClausesNew As List(Of LabelLinkInfo) = New List(Of LabelLinkInfo)
        Dim lstRevisedClausesNew As List(Of XElement) = New List(Of XElement)
        If Not objSecondLabel Is Nothing Then
            lstOriginalClausesNew = (From objLink As LabelLinkInfo In objSecondLabel.Entities Select objLink).ToList
            For Each objClause As LabelLinkInfo In lstOriginalClausesNew
                lstRevisedClausesNew.Add(XElement.Parse(objClause.BodyXML))
            Next
        Else
            ' With no second label, the right side is the revision XML list itself. Builders that
            ' add its children to new elements get copies, because LINQ to XML clones content that
            ' already has a parent.
            lstRevisedClausesNew = lstEntitiesXML
        End If

        Dim xComparison As XElement = <Entities><%= "" %></Entities>
        For Each objEntityID As Guid In lstEntityIDs
            Dim strEntityID As String = objEntityID.ToString
            ' Entities are matched by ID text against the lowercase, hyphenated Guid string, so
            ' stored IDs written in another Guid format do not match.
            Dim xFirstLabelEntity As XElement = (From e As XElement In lstRevisedClauses
                                                Where e.Elements("ID").Value = strEntityID Select e).FirstOrDefault
            Dim xSecondLabelEntity As XElement = (From e As XElement In lstRevisedClausesNew
                                        Where e.Elements("ID").Value = strEntityID Select e).FirstOrDefault
            'if both clauses have not been excluded continue
            If xFirstLabelEntity Is Nothing And xSecondLabelEntity Is Nothing Then
            ElseIf xFirstLabelEntity Is Nothing And Not xSecondLabelEntity Is Nothing Then
                Dim blnEntityExcluded2 As Boolean = CBool(xSecondLabelEntity.Elements("isExcluded").Value)
                If (blnEntityExcluded2 = False) Then
                    'added to label two
                    xComparison.Add(GetEntityAddedXML(strEntityID, xSecondLabelEntity))
                End If
            ElseIf Not xFirstLabelEntity Is Nothing And Not xSecondLabelEntity Is Nothing Then
                ' Both isExcluded flags are converted with CBool. Both excluded skips the entity;
                ' an entity included on both sides goes through the full body comparison.
                Dim blnEntityExcluded1 As Boolean = CBool(xFirstLabelEntity.Elements("isExcluded").Value)
                Dim blnEntityExcluded2 As Boolean = CBool(xSecondLabelEntity.Elements("isExcluded").Value)

                If blnEntityExcluded1 = True And blnEntityExcluded2 = True Then
                    Continue For 'clause was not included in either comparison
                ElseIf blnEntityExcluded1 = True And blnEntityExcluded2 = False Then
                    'added to label two
                    xComparison.Add(GetEntityAddedXML(strEntityID, xSecondLabelEntity))
                ElseIf blnEntityExcluded1 = False And blnEntityExcluded2 = True Then
                    'removed from label two
                    xComparison.Add(GetEntityDeletedXML(strEntityID, xFirstLabelEntity))
                ElseIf blnEntityExcluded1 = False And blnEntityExcluded2 = False Then
                    xComparison.Add(GetEntityComparisonXML(xFirstLabelEntity, xSecondLabelEntity))
                End If
            End If
        Next

        Return xComparison
    End Function

    ''' <summary>
    ''' Both versions show the second label's title and body, so the added entity reads the same on
    ''' either side of the report.
    ''' </summary>
    Private Shared Function GetEntityAddedXML(ByVal strEntityID As String, ByVal xSecondLabelEntity As XElement) As XElement
        Dim xResult As XElement = <Entity id=<%= strEntityID %>>
                                      <Change><%= CHANGE_ADDED_TEXT %></Change>
                                      <Version pos="1">
                                          <Title><%= xSecondLabelEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                          <Content></Content>
                                      </Version>
                                      <Version pos="2">
                                          <Title><%= xSecondLabelEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                          <Content></Content>
                                      </Version>
                                  </Entity>
        ' ElementAtOrDefault(0) is the Content of Version pos 1 and (1) is the Content of Version
        ' pos 2. Both receive copies of EBdyU and then EBdy, in that order.
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xSecondLabelEntity.Elements("EBdyU"))
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xSecondLabelEntity.Elements("EBdy"))
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xSecondLabelEntity.Elements("EBdyU"))
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xSecondLabelEntity.Elements("EBdy"))
        Return xResult
    End Function

    ''' <summary>
    ''' Both versions show the first label's title and body, with the Change set to removed.
    ''' </summary>
    Private Shared Function GetEntityDeletedXML(ByVal strEntityID As String, ByVal xFirstLabelEntity As XElement) As XElement
        Dim xResult As XElement = <Entity id=<%= strEntityID %>>
                                      <Change><%= CHANGE_REMOVED_TEXT %></Change>
                                      <Version pos="1">
                                          <Title><%= xFirstLabelEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                          <Content></Content>
                                      </Version>
                                      <Version pos="2">
                                          <Title><%= xFirstLabelEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                          <Content></Content>
                                      </Version>
                                  </Entity>
        ' The first label's EBdyU and EBdy are copied into each version's Content in the same
        ' order as the added builder uses.
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xFirstLabelEntity.Elements("EBdyU"))
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xFirstLabelEntity.Elements("EBdy"))
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xFirstLabelEntity.Elements("EBdyU"))
        xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xFirstLabelEntity.Elements("EBdy"))
        Return xResult
    End Function

    ''' <summary>
    ''' Normalises both entity bodies, then compares EBdyU and EBdy. If they match, the status is
    ''' unchanged, editedtitle, parked or unparked, and both bodies are copied unchanged. Otherwise
    ''' the entity is changed, and each body pair is diffed and marked inline before being placed in
    ''' Version pos 1 and pos 2.
    ''' </summary>
    Public Shared Function GetEntityComparisonXML(ByVal xFirstEntity As XElement, ByVal xSecondEntity As XElement) As XElement
        'remove some properties of xml because they are not compared and only used on the server.  (this is because keyword unique ids are different even though keyword is the same. This caused every keyword to appear to be changed
        'comparison is soley performed on xml not database id's
        CleanXMLOfWhitespace(xFirstEntity)
        ' CleanXMLOfWhitespace takes its argument ByRef and assigns a reparsed element. Unless
        ' parsing failed, both locals now refer to fresh copies, so the removals below leave the
        ' caller's label and revision elements untouched.
        CleanXMLOfWhitespace(xSecondEntity)
        ' The order matters. Keywords excluded on both sides and blank values are dropped, and
        ' metadata is removed, all before DeepEquals, so none of them can make identical bodies
        ' look different.
        RemoveExcludedKeywords(xFirstEntity, xSecondEntity)
        FixBlankProperties(xFirstEntity, xSecondEntity)
        RemoveEntityMetaData(xFirstEntity, xSecondEntity)

        ' Only the first EBdyU and the first EBdy are compared. A body missing on both sides
        ' counts as equal, and And evaluates both comparisons.
        Dim blnEntitiesAreSame As Boolean = XNode.DeepEquals(xFirstEntity.Elements("EBdyU").FirstOrDefault, xSecondEntity.Elements("EBdyU").FirstOrDefault) And
                                          XNode.DeepEquals(xFirstEntity.Elements("EBdy").FirstOrDefault, xSecondEntity.Elements("EBdy").FirstOrDefault)

        If (blnEntitiesAreSame = True) Then
            'entities are identical/unchanged
            Dim strEntityStatus As String = CHANGE_UNCHANGED_TEXT
            ' Later checks override earlier ones. A title edit combined with newly parking the
            ' entity gives parked; unparking gives unparked; only the title edit alone gives
            ' editedtitle.
            If Not xFirstEntity.Elements("PInf").Elements("Ttl").Value = xSecondEntity.Elements("PInf").Elements("Ttl").Value Then     'Check if the clause titles changed
                strEntityStatus = CHANGE_EDITED_TITLE_TEXT
            End If
            If Not CBool(xFirstEntity.Elements("isParked").Value) And CBool(xSecondEntity.Elements("isParked").Value) Then  'Check if the entity is being parked and remained unchanged
                strEntityStatus = CHANGE_PARKED_TEXT
            End If
            If CBool(xFirstEntity.Elements("isParked").Value) And Not CBool(xSecondEntity.Elements("isParked").Value) Then   'Check if the entity is being unparked and remained unchanged
                strEntityStatus = CHANGE_UNPARKED_TEXT
            End If
            Dim xResult As XElement = <Entity id=<%= xFirstEntity.Elements("ID").Value %>>
                                          <Change><%= strEntityStatus %></Change>
                                          <Version pos="1">
                                              <Title><%= xFirstEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                              <Content></Content>
                                          </Version>
                                          <Version pos="2">
                                              <Title><%= xSecondEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                              <Content></Content>
                                          </Version>
                                      </Entity>
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xFirstEntity.Elements("EBdyU"))
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xFirstEntity.Elements("EBdy"))
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xSecondEntity.Elements("EBdyU"))
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xSecondEntity.Elements("EBdy"))
            Return xResult
        Else
            'compare entity body
            Dim xResult As XElement = <Entity id=<%= xFirstEntity.Elements("ID").Value %>>
                                          <Change><%= CHANGE_CHANGED_TEXT %></Change>
                                          <Version pos="1">
                                              <Title><%= xFirstEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                              <Content></Content>
                                          </Version>
                                          <Version pos="2">
                                              <Title><%= xSecondEntity.Elements("PInf").Elements("Ttl").Value %></Title>
                                              <Content></Content>
                                          </Version>
                                      </Entity>

            ' These locals are passed ByRef, because GetXmlDiffOnEntities may replace the original
            ' with a rebuilt element. The element added to Version pos 1 is then the marked-up
            ' reconstruction.
            Dim xDiffOriginal As XElement = xFirstEntity.Elements("EBdyU").FirstOrDefault
            Dim xDiffUpdated As XElement = xSecondEntity.Elements("EBdyU").FirstOrDefault
            ' EBdyU and EBdy are diffed independently, so one body can gain change marks while the
            ' other stays as it was.
            GetXmlDiffOnEntities(xDiffOriginal, xDiffUpdated)
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xDiffOriginal)
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xDiffUpdated)

            Dim xOriginalBrowserDiffContent As XElement = xFirstEntity.Elements("EBdy").FirstOrDefault
            Dim xUpdatedBrowserDiffContent As XElement = xSecondEntity.Elements("EBdy").FirstOrDefault
            GetXmlDiffOnEntities(xOriginalBrowserDiffContent, xUpdatedBrowserDiffContent)
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(0).Add(xOriginalBrowserDiffContent)
            xResult.Elements("Version").Elements("Content").ElementAtOrDefault(1).Add(xUpdatedBrowserDiffContent)
            Return xResult
        End If
    End Function

    ''' <summary>
    '''Removes any keywords that have been excluded on both sides of the comparison.
    ''' </summary>
    ''' <param name="xFirstEntity"></param>
    ''' <param name="xSecondEntity"></param>
    ''' <remarks></remarks>
    Private Shared Sub RemoveExcludedKeywords(ByVal xFirstEntity As XElement, ByVal xSecondEntity As XElement)
        ' for every excluded keyword, make sure it is removed from both sides to eliminate it showing as an addition/delete
        For Each xExcludedKeyword As XElement In xSecondEntity.Descendants("Pr").Where(Function(x) x.Elements("isExcluded").Value = "true")
            ' Only keywords whose isExcluded text is exactly true in the second entity are
            ' considered. Each is matched in the first entity by its id element text.
            Dim strKeywordID As String = xExcludedKeyword.Elements("id").Value
            Dim ExcludedFirstEntity As XElement = (From x As XElement In xFirstEntity.Descendants("Pr")
                                              Where x.Elements("id").Value = strKeywordID).FirstOrDefault

            Dim blnIsExcluded As Boolean = False
            ' Boolean.TryParse accepts true or false in any letter case. When the matching keyword
            ' is missing, or its flag cannot be parsed, nothing is marked.
            If Not ExcludedFirstEntity Is Nothing AndAlso Boolean.TryParse(ExcludedFirstEntity.Elements("isExcluded").Value, blnIsExcluded) Then
                If blnIsExcluded Then
                    ExcludedFirstEntity.SetAttributeValue("REMOVETHIS", "true")
                    xExcludedKeyword.SetAttributeValue("REMOVETHIS", "true")
                End If
            End If
        Next

        'remove the marked keywords from both sides
        Dim xCommentsSelectedFirstEntity = xFirstEntity.DescendantsAndSelf.Where(Function(x) x.@REMOVETHIS = "true")
        ' Marked keywords are removed with their subtrees. A keyword excluded only in the second
        ' entity stays, so InsertRemovesInlineXML can later mark it removed.
        xCommentsSelectedFirstEntity.Remove()
        Dim xCommentsSelectedSecondEntity = xSecondEntity.DescendantsAndSelf.Where(Function(x) x.@REMOVETHIS = "true")
        xCommentsSelectedSecondEntity.Remove()
    End Sub

    ''' <summary>
    ''' Drops keyword values that carry no content from both entities, so an empty value on one side
    ''' is not seen as an addition or removal. It applies the same rule to each side and then
    ''' removes the marked PrV elements.
    ''' </summary>
    Private Shared Sub FixBlankProperties(ByVal xFirstEntity As XElement, ByVal xSecondEntity As XElement)
        ' make sure blank keywords are removed from both sides to eliminate it showing as an addition/delete
        Try
            For Each objkeyword As XElement In xFirstEntity.Descendants("Pr")
                'look for keyword value
                Dim objKeywordValue As XElement = objkeyword.Elements("PrV").FirstOrDefault
                If Not objKeywordValue Is Nothing Then
                    ' Elements counts child elements only, so a PrV holding bare text and no
                    ' elements is also marked. A PrV whose only child is a self-closing Txt is
                    ' marked as well.
                    If objKeywordValue.Elements.Count = 0 Then
                        'remove empty value elements
                        objKeywordValue.SetAttributeValue("REMOVETHIS", "true")
                    ElseIf objKeywordValue.Elements.Count = 1 AndAlso Not objKeywordValue.Elements("Txt").FirstOrDefault Is Nothing AndAlso objKeywordValue.Elements("Txt").FirstOrDefault.IsEmpty Then
                        'remove empty keywords
                        objKeywordValue.SetAttributeValue("REMOVETHIS", "true")
                    End If

                End If
            Next

            For Each objkeyword As XElement In xSecondEntity.Descendants("Pr")
                'look for keyword value
                Dim objKeywordValue As XElement = objkeyword.Elements("PrV").FirstOrDefault
                If Not objKeywordValue Is Nothing Then
                    If objKeywordValue.Elements.Count = 0 Then
                        'remove empty value elements
                        objKeywordValue.SetAttributeValue("REMOVETHIS", "true")
                    ElseIf objKeywordValue.Elements.Count = 1 AndAlso Not objKeywordValue.Elements("Txt").FirstOrDefault Is Nothing AndAlso objKeywordValue.Elements("Txt").FirstOrDefault.IsEmpty Then
                        'remove empty keywords
                        objKeywordValue.SetAttributeValue("REMOVETHIS", "true")
                    End If
                End If
            Next

            'remove the marked values from both sides
            Dim xCommentsSelectedFirstEntity = xFirstEntity.DescendantsAndSelf.Where(Function(x) x.@REMOVETHIS = "true")
            ' Removal happens after both loops, so marking never changes the sequences being
            ' walked. An exception is caught, and the comparison continues with the entities as
            ' they stand.
            xCommentsSelectedFirstEntity.Remove()
            Dim xCommentsSelectedSecondEntity = xSecondEntity.DescendantsAndSelf.Where(Function(x) x.@REMOVETHIS = "true")
            xCommentsSelectedSecondEntity.Remove()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Last-modified date and user are removed at every depth from both entities, so edits that
    ''' only touch this metadata do not count as changes in DeepEquals.
    ''' </summary>
    Private Shared Sub RemoveEntityMetaData(ByVal xFirstEntity As XElement, ByVal xSecondEntity As XElement)
        Try
            ' remove the meta data attributes (they are not part of the content per the end user)
            xFirstEntity.Descendants("lastModifiedDate").Remove()
            xFirstEntity.Descendants("lastModifiedUserID").Remove()
            xSecondEntity.Descendants("lastModifiedDate").Remove()
            xSecondEntity.Descendants("lastModifiedUserID").Remove()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Re-serialises the element, deletes whitespace between any closing and opening tags, and
    ''' reparses it. For example, a body whose P child sits on its own indented line becomes the
    ''' same XML with no whitespace text nodes. A space between two inline elements is lost in the
    ''' same way. On failure the argument is left as it was.
    ''' </summary>
    Private Shared Sub CleanXMLOfWhitespace(ByRef xEntity As XElement)
        Try
            Dim strEntity As String = xEntity.ToString
            Dim rRemoveEmptySpaceBetweenElements As New Text.RegularExpressions.Regex(">\s*<")
            strEntity = rRemoveEmptySpaceBetweenElements.Replace(strEntity, "><")
            xEntity = XElement.Parse(strEntity.Trim())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes comments from both bodies, then compares them. Only when they differ, XmlDiff
    ''' reports a difference, and XmlDiffIsValid still finds a real change, is the inline change
    ''' markup built. Both arguments are ByRef because BuildUpDifferenceXML may replace the original
    ''' body.
    ''' </summary>
    Public Shared Sub GetXmlDiffOnEntities(ByRef xFirstEntityBody As XElement, ByRef xSecondEntityBody As XElement)
        Dim xResults As New XDocument
        Dim blnIdentical As Boolean = False
        ' Comment nodes are removed first, so comment-only edits can never reach the diff.
        CleanupEntityFragment(xFirstEntityBody)
        CleanupEntityFragment(xSecondEntityBody)

        If (XNode.DeepEquals(xFirstEntityBody, xSecondEntityBody) = True) Then
            'entities are identical/unchanged
        Else
            Try
                Using writer As XmlWriter = xResults.CreateWriter
                    ' With XmlDiffOptions.None, every node kind and all whitespace take part in
                    ' the diff. XmlDiffIsValid then filters out whitespace-only operations.
                    Dim xmldiff As New Microsoft.XmlDiffPatch.XmlDiff(Microsoft.XmlDiffPatch.XmlDiffOptions.None)
                    blnIdentical = xmldiff.Compare(xFirstEntityBody.CreateReader, xSecondEntityBody.CreateReader, writer)
                    writer.Flush()
                End Using
            Catch ex As Exception

            End Try

            ' If Compare throws, blnIdentical stays False and the diffgram may have no root.
            ' XmlDiffIsValid returns True for that case, so the markup is still built.
            If blnIdentical = False Then
                If XmlDiffIsValid(xResults) Then
                    ' build up one entity of original and changed
                    BuildUpDifferenceXML(xFirstEntityBody, xSecondEntityBody)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Formats the original entity xml and the newly modified entity xml to show exactly where in the entity the changes were made.
    ''' </summary>
    ''' <param name="xOriginalEntity"></param>
    ''' <param name="xChangedEntity"></param>
    ''' <remarks></remarks>
    Public Shared Sub BuildUpDifferenceXML(ByRef xOriginalEntity As XElement, ByRef xChangedEntity As XElement)
        ' The original is rebuilt first, so the later passes can look up each changed keyword's
        ' previous content by id. The passes then run in the order added, parked or unparked,
        ' value changes, and removals.
        xOriginalEntity = ReconstructOriginalEntity(xOriginalEntity, xChangedEntity)

        InsertAdditionInlineXML(xOriginalEntity, xChangedEntity)

        InsertParkedChangesInlineXML(xOriginalEntity, xChangedEntity)

        InsertChangesInlineXML(xOriginalEntity, xChangedEntity)

        ' Removal runs last. Its change attribute therefore overwrites an earlier parked or
        ' unparked mark on the same keyword, and keywords excluded on both sides are dropped only
        ' after the value checks.
        InsertRemovesInlineXML(xOriginalEntity, xChangedEntity)
    End Sub

    ''' <summary>
    ''' Ensures that the original entity has all of the content that it originally had, and is not influenced by the changes.
    ''' </summary>
    ''' <param name="xOriginalEntity"></param>
    ''' <param name="xChangedEntity"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReconstructOriginalEntity(ByVal xOriginalEntity As XElement, ByVal xChangedEntity As XElement) As XElement
        ' The result takes its keyword layout from the changed entity. Each keyword in it is then
        ' refilled with the original keyword's attributes and content, looked up by id element
        ' text.
        Dim xBaseEntity As XElement = GetEntityStructure(xChangedEntity)

        For Each xChangedKeyword As XElement In xBaseEntity.Descendants("Pr")
            Dim xKeywordToRebuild As XElement
            'Get the newly modified keyword
            Dim strChangedKeywordID As String = xChangedKeyword.Elements("id").Value
            Dim xOriginalKeyword As XElement = (From x As XElement In xOriginalEntity.Descendants("Pr")
                                                Where x.Elements("id").Value = strChangedKeywordID).FirstOrDefault
            ' Build a copy of the keyword, including all changes resulting from later iterations of the entity (but excluding changes made in this version of the entity)
            If Not xOriginalKeyword Is Nothing Then
                ' Working from a copy means the content moved into the skeleton is not detached
                ' from xOriginalEntity.
                xKeywordToRebuild = New XElement(xOriginalKeyword)
            Else
                Dim xChangedKeywordFromChangedEntity As XElement = (From x As XElement In xChangedEntity.Descendants("Pr")
                                                Where x.Elements("id").Value = strChangedKeywordID).FirstOrDefault
                ' Ok, this keyword was totally added in a previous version of the entity
                If xChangedKeywordFromChangedEntity Is Nothing Then
                    'This should never happen
                    Continue For
                Else
                    ' A keyword found only in the changed entity is copied from there and tagged
                    ' added. The copied attribute then lets InsertAdditionInlineXML mark its
                    ' counterpart too.
                    xKeywordToRebuild = New XElement(xChangedKeywordFromChangedEntity)
                    'State that this is a new keyword
                    xKeywordToRebuild.SetAttributeValue("change", CHANGE_ADDED_TEXT)
                End If

            End If

            ' xChangedKeyword is the keyword inside xBaseEntity, so this call fills the returned
            ' skeleton.
            ReconstructOriginalKeyword(xKeywordToRebuild, xChangedKeyword)
        Next
        Return xBaseEntity
    End Function

    ''' <summary>
    ''' Ensures that the original keyword has all of the content that it originally had, and is not influenced by the changes in later versions.
    ''' </summary>
    ''' <param name="xOriginalKeyword"></param>
    ''' <param name="xNewKeyword"></param>
    ''' <remarks></remarks>
    Private Shared Sub ReconstructOriginalKeyword(ByVal xOriginalKeyword As XElement, ByRef xNewKeyword As XElement)
        ' The skeleton keyword's attributes are replaced wholesale by the source keyword's. This
        ' is how an added tag set in ReconstructOriginalEntity reaches the result.
        xNewKeyword.Attributes.Remove()

        'copy attributes
        For Each att In xOriginalKeyword.Attributes()
            xNewKeyword.Add(att)
        Next

        ' copy all elements except the value and the id--we don't want to touch those
        For Each xChildElement In xOriginalKeyword.Elements()
            ' PrV and id are kept as they are in the skeleton. Only the other children, such as
            ' PrN and flags, are appended from the source.
            If Not xChildElement.Name.LocalName = "PrV" And Not xChildElement.Name.LocalName = "id" Then
                xNewKeyword.Add(xChildElement)
            End If
        Next

        Dim xKeywordValue As XElement = xOriginalKeyword.Elements("PrV").FirstOrDefault
        If Not xKeywordValue Is Nothing Then
            ' need to add the value element if it doesn't exist (only id's are required by the database)
            If xNewKeyword.Elements("PrV").FirstOrDefault Is Nothing Then
                ' The new PrV is placed right after PrN, which was appended just above from the
                ' source keyword.
                Dim objKeywordName As XElement = xNewKeyword.Elements("PrN").FirstOrDefault
                objKeywordName.AddAfterSelf(New XElement("PrV", ""))
            End If

            ' Add any of the old values that should not have been changed
            For Each Element As XElement In xKeywordValue.Elements
                ' Nested Pr elements are skipped because the skeleton already holds them in place.
                ' Only value content such as Txt is copied over.
                If Not Element.Name.LocalName = "Pr" Then
                    'prevent value tags from being added to keyword values, as in html format keywords are contained in the value elements
                    xNewKeyword.Elements("PrV").FirstOrDefault.Add(New XElement(Element))
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Makes a copy of the entity that keeps its layout but strips keyword content. Each Pr keeps
    ''' only its id and PrV. A PrV with no nested Pr is removed, and a PrV that has nested Pr keeps
    ''' only those Pr and id children.
    ''' </summary>
    Private Shared Function GetEntityStructure(ByVal xEntity As XElement) As XElement
        ' Do all of our deletion on the new entity
        Dim xNewEntity As New XElement(xEntity)

        ' Ensure that every keyword is inside the value node -- this allows it to be structured correctly when later nested inside a table

        For Each xKeyword As XNode In xNewEntity.Descendants("Pr").Nodes
            Dim xKeywordElement = CType(xKeyword, XElement)
            If Not xKeywordElement.Name.LocalName = "PrV" And Not xKeywordElement.Name.LocalName = "id" Then
                xKeywordElement.SetAttributeValue("REMOVETHIS", "true")
            End If
        Next

        ' A PrV that holds no nested keyword is dropped entirely, since ReconstructOriginalKeyword
        ' refills values from the original.
        For Each xKeywordValue As XElement In xNewEntity.Descendants("PrV")
            If xKeywordValue.Elements("Pr").FirstOrDefault Is Nothing Then
                'its the whole value Element redundant
                xKeywordValue.SetAttributeValue("REMOVETHIS", "true")
            Else

                For Each xKeywordValueNode As XNode In xKeywordValue.Nodes
                    Dim xKeywordValueElement = CType(xKeywordValueNode, XElement)
                    If Not xKeywordValueElement.Name.LocalName = "Pr" And Not xKeywordValueElement.Name.LocalName = "id" Then
                        xKeywordValueElement.SetAttributeValue("REMOVETHIS", "true")
                    End If
                Next
            End If

        Next

        ' All tagged nodes are removed in one pass after both loops, so the loops never change a
        ' sequence they are still walking.
        Dim xCommentsSelectedFirstEntity = xNewEntity.DescendantsAndSelf.Where(Function(x) x.@REMOVETHIS = "true")
        xCommentsSelectedFirstEntity.Remove()

        ' Each keyword's attributes are cleared except an id attribute. Change marks copied from
        ' an earlier comparison therefore cannot show up in the rebuilt original.
        For Each xKeyword As XElement In xNewEntity.Descendants("Pr")
            ' delete the change string that marked the original keyword as changed (we don't want to see this in our original)
            Dim strId As String = xKeyword.@id
            xKeyword.Attributes.Remove()
            xKeyword.SetAttributeValue("id", strId)
        Next

        Return xNewEntity
    End Function

    ''' <summary>
    '''Processes an entity xml to mark every keyword that has been added.
    ''' </summary>
    ''' <param name="xOriginalEntity"></param>
    ''' <param name="xChangedEntity"></param>
    ''' <remarks></remarks>
    Public Shared Sub InsertAdditionInlineXML(ByRef xOriginalEntity As XElement, ByRef xChangedEntity As XElement)
        ' Copies the added tag from a rebuilt original keyword to the changed keyword with the
        ' same id. Both sides of a newly introduced keyword then carry change set to added.
        For Each xKeyword As XElement In xChangedEntity.Descendants("Pr")
            ' Check whether this keyword has been changed before
            Dim strKeywordID As String = xKeyword.Elements("id").Value
            Dim xOldKeyword As XElement = (From x As XElement In xOriginalEntity.Descendants("Pr")
                                                Where x.Elements("id").Value = strKeywordID).FirstOrDefault
            If Not xOldKeyword Is Nothing AndAlso xOldKeyword.@change = CHANGE_ADDED_TEXT Then
                'keyword has been added in previous version
                xKeyword.SetAttributeValue("change", CHANGE_ADDED_TEXT)
            End If
        Next
    End Sub


    ''' <summary>
    '''Processes an entity xml to mark every keyword that has been removed.
    ''' </summary>
    ''' <param name="xOriginalEntity"></param>
    ''' <param name="xChangedEntity"></param>
    ''' <remarks></remarks>
    Public Shared Sub InsertRemovesInlineXML(ByRef xOriginalEntity As XElement, ByRef xChangedEntity As XElement)
        'mark removed or changed
        For Each changeExcludedNode As XElement In xChangedEntity.Descendants("Pr").Where(Function(x) x.Elements("isExcluded").Value = "true")
            ' Only keywords whose isExcluded text is exactly true in the changed entity are
            ' examined. They are matched to the rebuilt original by id element text.
            Dim strKeywordID As String = changeExcludedNode.Elements("id").Value
            Dim originalExcludedNode As XElement = (From x As XElement In xOriginalEntity.Descendants("Pr")
                                                Where x.Elements("id").Value = strKeywordID).FirstOrDefault
            Dim blnIsExcluded As Boolean = False
            ' If the original was included, the keyword is marked removed. If it was excluded too,
            ' it is tagged on both sides and disappears from the report. A missing or unparseable
            ' original flag leaves the keyword untouched.
            If Not originalExcludedNode Is Nothing AndAlso Boolean.TryParse(originalExcludedNode.Elements("isExcluded").Value, blnIsExcluded) Then
                If blnIsExcluded = False Then
                    changeExcludedNode.SetAttributeValue("change", CHANGE_REMOVED_TEXT)
                Else
                    'keyword has been both previously excluded and subsequently excluded
                    originalExcludedNode.SetAttributeValue("REMOVETHIS", "true")
                    changeExcludedNode.SetAttributeValue("REMOVETHIS", "true")
                End If
            End If
        Next

        'remove them from both sides
        Dim xCommentsSelectedFirstEntity = xOriginalEntity.DescendantsAndSelf.Where(Function(x) x.@REMOVETHIS = "true")
        ' Removal runs on both trees after the loop. Because the entities are passed ByRef, the
        ' callers see the trimmed trees.
        xCommentsSelectedFirstEntity.Remove()
        ' remove nodes that shouldn't show up at all
        Dim xCommentsSelectedSecondEntity = xChangedEntity.DescendantsAndSelf.Where(Function(x) x.@REMOVETHIS = "true")
        xCommentsSelectedSecondEntity.Remove()
    End Sub

    ''' <summary>
    ''' Compares each changed keyword's isParked element with the original's, matched by id. False
    ''' to true gives change parked, and true to false gives unparked. The check is skipped when
    ''' either flag element is missing or the original keyword has no children.
    ''' </summary>
    Public Shared Sub InsertParkedChangesInlineXML(ByRef xOriginalEntity As XElement, ByRef xChangedEntity As XElement)
        ' Check to see if any keywords have been parked, and switch this property as needed
        For Each xKeyword As XElement In xChangedEntity.Descendants("Pr")
            ' Check whether this keyword has been changed before
            Dim strKeywordID As String = xKeyword.Elements("id").Value
            Dim xOldKeyword As XElement = (From x As XElement In xOriginalEntity.Descendants("Pr")
                                                Where x.Elements("id").Value = strKeywordID).FirstOrDefault
            If Not xOldKeyword Is Nothing AndAlso xOldKeyword.Elements.Count > 0 Then
                Dim xIsOldKeywordParked As XElement = xOldKeyword.Elements("isParked").FirstOrDefault
                Dim xIsNewKeywordParked As XElement = xKeyword.Elements("isParked").FirstOrDefault
                If Not xIsOldKeywordParked Is Nothing And Not xIsNewKeywordParked Is Nothing Then

                    Dim blnIsOldKeyWordParked As Boolean = CBool(xIsOldKeywordParked.Value)
                    Dim blnIsNewKeyWordParked As Boolean = CBool(xIsNewKeywordParked.Value)
                    ' The two tests exclude each other, so at most one mark is set per keyword.
                    ' Equal flags leave any existing change attribute in place.
                    If Not blnIsOldKeyWordParked And blnIsNewKeyWordParked Then
                        'keyword is being parked in different version
                        xKeyword.SetAttributeValue("change", CHANGE_PARKED_TEXT)
                    End If
                    If blnIsOldKeyWordParked And Not blnIsNewKeyWordParked Then
                        'keyword is being unparked in different version
                        xKeyword.SetAttributeValue("change", CHANGE_UNPARKED_TEXT)
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    '''Processes an entity xml to mark every keyword value that has been added, removed or changed.
    ''' </summary>
    ''' <param name="xOriginalEntity"></param>
    ''' <param name="xChangedEntity"></param>
    ''' <remarks></remarks>
    Public Shared Sub InsertChangesInlineXML(ByRef xOriginalEntity As XElement, ByRef xChangedEntity As XElement)
        'mark removed or changed
        For Each xKeyword As XElement In xChangedEntity.Descendants("Pr")
            ' Check whether this keyword has been changed before
            Dim strKeywordID As String = xKeyword.Elements("id").Value
            ' Keywords with an empty id are skipped, so they can never be matched to an original
            ' keyword.
            If String.IsNullOrEmpty(strKeywordID) Then
                'this should never happen. The array of keywords has an empty element in it.
                Continue For
            End If
            'Get the original keyword
            Dim xOldKeyword As XElement = (From x As XElement In xOriginalEntity.Descendants("Pr")
                                           Where x.Elements("id").Value = strKeywordID).FirstOrDefault
            If Not xOldKeyword Is Nothing OrElse xOldKeyword.Nodes.Count > 0 Then
                ' The branches cover the four combinations of value present or absent. Only when
                ' both keywords have a PrV are the two values compared in detail.
                If xKeyword.Elements("PrV").FirstOrDefault Is Nothing And xOldKeyword.Elements("PrV").FirstOrDefault Is Nothing Then
                    'do nothing as both keywords have no value. The keyword is not changed
                ElseIf Not xKeyword.Elements("PrV").FirstOrDefault Is Nothing And xOldKeyword.Elements("PrV").FirstOrDefault Is Nothing Then
                    'keyword recieved a value
                    If xKeyword.Elements("PrV").Elements("Txt").Nodes.Count > 0 Then
                        ' A newly received value is marked only when its Txt has content. An empty
                        ' Txt added on the changed side stays unmarked.
                        xKeyword.Elements("PrV").Elements("Txt").@change = CHANGE_ADDED_TEXT
                    End If
                ElseIf Not xOldKeyword.Elements("PrV").FirstOrDefault Is Nothing And xKeyword.Elements("PrV").FirstOrDefault Is Nothing Then
                    'keyword lost its value
                    If xOldKeyword.Elements("PrV").Elements("Txt").Nodes.Count > 0 Then
                        ' The lost value is copied from the original into a new PrV on the changed
                        ' keyword and marked removed, so the report can still show what
                        ' disappeared.
                        xKeyword.Add(New XElement("PrV", ""))
                        xKeyword.Elements("PrV").First.Add(New XElement(xOldKeyword.Elements("PrV").Elements("Txt").FirstOrDefault))
                        xKeyword.Elements("PrV").Elements("Txt").@change = CHANGE_REMOVED_TEXT
                    End If
                Else
                    ' When both keywords have a PrV, CompareKeywordValues inspects their first Txt
                    ' elements.
                    CompareKeywordValues(xOldKeyword, xKeyword)

                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares the values beneath the keywords, marking them for deletion, insertion, or change respectively.
    ''' </summary>
    ''' <param name="xOriginalKeyword"></param>
    ''' <param name="xChangedKeyword"></param>
    ''' <remarks></remarks>
    Private Shared Sub CompareKeywordValues(ByRef xOriginalKeyword As XElement, ByRef xChangedKeyword As XElement)
        ' Only the first Txt under each PrV is compared; any further Txt elements are ignored.
        Dim xOldValue As XElement = xOriginalKeyword.Elements("PrV").Elements("Txt").FirstOrDefault
        Dim xNewValue As XElement = xChangedKeyword.Elements("PrV").Elements("Txt").FirstOrDefault

        ' Worked cases: empty or missing old with non-empty new gives added; non-empty old with
        ' empty or missing new copies the old Txt back and gives removed; both non-empty gives
        ' changed unless judged identical; both empty gives no mark.
        If xOldValue Is Nothing And xNewValue Is Nothing Then
            'do nothing as both keyword values have no value
        ElseIf (xOldValue Is Nothing OrElse xOldValue.Nodes.Count = 0) And (Not xNewValue Is Nothing AndAlso xNewValue.Nodes.Count > 0) Then
            'keyword value was added
            xChangedKeyword.Elements("PrV").Elements("Txt").@change = CHANGE_ADDED_TEXT
        ElseIf Not xOldValue Is Nothing AndAlso xOldValue.Nodes.Count > 0 AndAlso (xNewValue Is Nothing OrElse xNewValue.Nodes.Count = 0) Then
            'keyword value was removed
            xChangedKeyword.Add(New XElement("PrV", ""))
            xChangedKeyword.Elements("PrV").First.Add(New XElement(xOriginalKeyword.Elements("PrV").Elements("Txt").FirstOrDefault))
            xChangedKeyword.Elements("PrV").Elements("Txt").@change = CHANGE_REMOVED_TEXT
        ElseIf Not xOldValue Is Nothing AndAlso xOldValue.Nodes.Count > 0 AndAlso Not xNewValue Is Nothing AndAlso xNewValue.Nodes.Count > 0 Then
            ' The mark is set on the first Txt of the changed keyword's PrV, which is where
            ' AddChangeSummary counts value changes.
            If GetKeywordValuesAreIdentical(xOldValue, xNewValue) = False Then
                xChangedKeyword.Elements("PrV").Elements("Txt").@change = CHANGE_CHANGED_TEXT
            End If
        Else
            ' ignore keyword values that were/are blank
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the two values are deep-equal, when XmlDiff reports them identical, or
    ''' when its only differences are whitespace-only operations. Passing Nothing for either value
    ''' throws.
    ''' </summary>
    Public Shared Function GetKeywordValuesAreIdentical(ByRef xFirstKeywordValue As XElement, ByRef xSecondKeywordValue As XElement) As Boolean
        Dim xResults As New XDocument
        Dim blnIdentical As Boolean = False


        ' Or evaluates both operands, which is harmless here because both are only tested against
        ' Nothing.
        If xFirstKeywordValue Is Nothing Or xSecondKeywordValue Is Nothing Then
            Throw New Exception("GetKeywordValuesAreIdentical: empty keyword values")
        End If

        If (XNode.DeepEquals(xFirstKeywordValue, xSecondKeywordValue) = True) Then
            'keyword values are identical/unchanged
            Return True
        Else
            Try
                Using writer As XmlWriter = xResults.CreateWriter
                    Dim xmldiff As New Microsoft.XmlDiffPatch.XmlDiff(Microsoft.XmlDiffPatch.XmlDiffOptions.None)
                    blnIdentical = xmldiff.Compare(xFirstKeywordValue.CreateReader, xSecondKeywordValue.CreateReader, writer)
                    writer.Flush()
                End Using
            Catch ex As Exception

            End Try

            ' If Compare throws, blnIdentical stays False and the diffgram may have no root.
            ' XmlDiffIsValid returns True for that case, so the values are reported as different.
            If blnIdentical = False Then
                If (XmlDiffIsValid(xResults) = False) Then
                    'Ignore the difference
                    blnIdentical = True

                End If
            End If
        End If

        Return blnIdentical
    End Function

    ''' <summary>
    ''' Removes every comment node at any depth. Remove on the sequence takes a snapshot first, so
    ''' removing while enumerating does not break.
    ''' </summary>
    Public Shared Sub CleanupEntityFragment(ByRef xEntity As XElement)
        Dim xCommentsSelectedFirstEntity = xEntity.DescendantNodes.Where(Function(x) TypeOf (x) Is XComment)
        If Not xCommentsSelectedFirstEntity Is Nothing Then
            xCommentsSelectedFirstEntity.Remove()
        End If
    End Sub

    ''' <summary>
    ''' Cleans up the XML Diff object to strip out unwanted additions
    ''' </summary>
    ''' <param name="xDifferences">The original difference xml.</param>
    ''' <returns>True if the xml contains differences. Returns false if the only differences are unwanted additions.</returns>
    ''' <remarks>Eg. this method ensures that if a property was added, but containing only new line characters, that change is then ignored.</remarks>
    Public Shared Function XmlDiffIsValid(ByRef xDifferences As XDocument) As Boolean
        ' Edits the diffgram in place: add and change operations whose text is empty or
        ' whitespace-only are dropped. It returns False when no add, change or remove operation
        ' remains in the XmlDiff namespace. A document without a root counts as valid.
        Dim xNewlineImageAdditions As IEnumerable(Of XElement)
        Dim xNewlineImageRemovals As IEnumerable(Of XElement)
        Dim blnIsValid As Boolean = True
        If xDifferences.Root Is Nothing Then
            'no diffgram to clean up
            Return True
        End If
        ' if any additions are empty, remove them from the list (as they should be marked unchanged)
        xNewlineImageAdditions = From ws As XElement In xDifferences.Root.Descendants("{http://schemas.microsoft.com/xmltools/2002/xmldiff}add")
                          Where String.IsNullOrWhiteSpace(ws.Value)
                          Select ws
        ' Whitespace-only additions are dropped. For example, an operation adding only a newline
        ' disappears, and if it was the only operation the method returns False.
        If Not xNewlineImageAdditions Is Nothing Then
            xNewlineImageAdditions.Remove()
        End If

        ' if any changes were from newline, remove them from the list (as they should be marked unchanged)
        xNewlineImageRemovals = From ws As XElement In xDifferences.Root.Descendants("{http://schemas.microsoft.com/xmltools/2002/xmldiff}change")
                          Where String.IsNullOrWhiteSpace(ws.Value)
                          Select ws
        ' A change operation whose text is empty or whitespace-only is dropped the same way.
        ' Remove operations are never filtered.
        If Not xNewlineImageRemovals Is Nothing Then
            xNewlineImageRemovals.Remove()
        End If

        ' The three counts are taken after filtering, so only substantive operations can keep the
        ' result True.
        If xDifferences.Root.Descendants("{http://schemas.microsoft.com/xmltools/2002/xmldiff}add").Count = 0 And
            xDifferences.Root.Descendants("{http://schemas.microsoft.com/xmltools/2002/xmldiff}change").Count = 0 And
            xDifferences.Root.Descendants("{http://schemas.microsoft.com/xmltools/2002/xmldiff}remove").Count = 0 Then
            blnIsValid = False

        End If

        Return blnIsValid
    End Function
#End Region
#End Region
#End Region

    ''' <summary>
    ''' Holds one diff entry: its kind, its XML, and a list of positions as strings. XmlPositions
    ''' starts as a new empty list for each instance, so entries can be added without creating one
    ''' first.
    ''' </summary>
    Public Class clsDiffInfo

        ''' <summary>
        ''' The values are fixed at 0, 1 and 2, so any stored or compared numeric form keeps working
        ''' as long as they are not renumbered.
        ''' </summary>
        Public Enum DiffType
            Add = 0
            Change = 1
            Remove = 2
        End Enum
        Public Property XmlPositions As New List(Of String)
        Public Property XmlDiffType As DiffType
        Public Property Xml As XElement
    End Class

    ''' <summary>
    ''' Progress callback, invoked after each section with a 1-based index, the total number of
    ''' sections, and a display title.
    ''' </summary>
    Public Delegate Sub ReportComparisonProgress(ByVal intIndex As Integer, ByVal intTotal As Integer, ByVal strTitle As String)
End Class
