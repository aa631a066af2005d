''' <summary>
''' Holds one shared outline-spec view over a Specification and turns its classification tree and
''' systems into a SCOPE page XDocument. Callers get the object through Instance, which builds it on
''' the first call and returns that same object until RemoveInstance clears it. XML walks groups,
''' subgroups, worksections and their systems, and posts load progress as it goes. Check-out details
''' come from the multiplayer manager's OutlineSpec flag through UpdateCheckedOutInformation and are
''' kept in the ICheckOutable properties. Update and SetNotDirty drive the inherited IsDirty flag
''' against the save list.
''' </summary>
Public Class OutlineSpecViewModel
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable

    ''' <summary>
    ''' Shared by every caller in the process; it is Nothing until Instance first runs and again
    ''' after RemoveInstance.
    ''' </summary>
    Private Shared _instance As OutlineSpecViewModel = Nothing

    ''' <summary>
    ''' The specification argument is used only when no instance exists; later calls return the
    ''' existing object even if a different specification is passed, so call RemoveInstance first to
    ''' bind a new one.
    ''' </summary>
    Public Shared Function Instance(ByVal specification As Specification) As OutlineSpecViewModel
        If _instance Is Nothing Then
            _instance = New OutlineSpecViewModel(specification)
        End If

        Return _instance
    End Function

    ''' <summary>
    ''' The next Instance call builds a new object, with IncludeValidateInfo False, check-out fields
    ''' Nothing and lock count 1.
    ''' </summary>
    Public Shared Sub RemoveInstance()
        _instance = Nothing
    End Sub

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            Dim strKey = "OutlineSpec" & ParentSpec.ScopeEditorID.ToString() 'This used to be only based on ENtityID, but does an outline spec view model exist for each scope editor or is the spec consistent across scope editors inside the multiplayermanager?
            ' The key is the hash of the combined text, so view models over the same ScopeEditorID
            ' produce the same key.
            Return strKey.GetHashCode()
        End Get
    End Property

    ''' <summary>
    ''' A new document is built on every read, so each access redoes the tree walk, reparses every
    ''' description and posts the progress notifications again.
    ''' </summary>
    Public ReadOnly Property XML() As XDocument
        Get
            Dim intCounter As Integer
            Dim colEntsSortedByNodeMarker As New List(Of XElement)
            Dim strNodeMarker As String
            Dim intItemTotal As Integer

            intCounter = 0

            'for the sections too...
            Dim arrChanged As SystemEntity() = ParentSpec.GetSystems

            ' Candidates leave out clause-level items and prelim or editable worksections; the
            ' list is pruned below and then filtered by level at each nesting step.
            Dim arrGroupsAndLowerWithSystems = New List(Of ClassificationItem)(From cii In ParentSpec.GetAllClassificationItems() Where cii.CAWSNumberingLevel <> ClassificationItem.enumCawsLevel.Clause AndAlso Not cii.IsPrelimOrEditableWorksection).ToList
            Dim arrNodeMarkers = From s In arrChanged Select s.PrimaryClassificationItem.Notation

            'Remove nodes without systems 
            For Each ci In arrGroupsAndLowerWithSystems.ToArray()
                ' An item is kept only if its Notation is a plain string prefix of at least one
                ' system's primary classification Notation, so branches with no systems under them
                ' drop out; the loop runs over an array copy, which lets items be removed from the
                ' list inside it.
                If (From s In arrChanged Select s).Any(Function(s) s.PrimaryClassificationItem.Notation.StartsWith(ci.Notation)) = False Then
                    arrGroupsAndLowerWithSystems.Remove(ci)
                End If
            Next


            'Only use groups, but include all level 2 and lower nodes above them
            Dim arrGroups = (From ci In arrGroupsAndLowerWithSystems Where ci.CAWSNumberingLevel = ClassificationItem.enumCawsLevel.Group).ToArray
            intItemTotal = arrGroups.Count
            Dim arrSystemsGroupedChanged As New List(Of Guid)

            ' Flagged system IDs are gathered once here and used only after the document is built,
            ' to tag matching Ent elements.
            If IncludeValidateInfo Then
                For Each objSystemID In From s In arrChanged Select s.EntityID
                    If ParentSpec.SystemHasOutstandingValidateActions(objSystemID) Then
                        arrSystemsGroupedChanged.Add(objSystemID)
                    End If
                Next
            End If

            ' Nesting is strictly group, subgroup, worksection, system: a system appears only if
            ' its classification Notation starts with the Notation of a worksection that itself
            ' sits under a kept subgroup and group.
            For Each ci In arrGroups
                Dim objProgress As New Hashtable

                intCounter += 1

                objProgress("Index") = intCounter
                ' Total is one more than the group count, so with three groups the posts carry
                ' Index 1, 2 and 3 against Total 4.
                objProgress("Total") = arrGroups.Count + 1

                NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.LoadEditorProgress", Nothing, objProgress)

                Dim objDescription As XElement = Nothing

                If Not String.IsNullOrEmpty(ci.Description) Then
                    ' A non-empty description must be a single well-formed XML element, or
                    ' XElement.Parse throws and the whole XML read fails; an empty description
                    ' leaves PrV with no content.
                    objDescription = XElement.Parse(ci.Description, LoadOptions.PreserveWhitespace)
                End If

                ' Every level uses this same shape: cde from CAWSNotation, ttl from Title, and one
                ' description Pr whose id is the Notation plus "_U_Des", with the excluded flag
                ' given both as the isx attribute and as an isExcluded child.
                Dim objItemEnts = <Ents cde=<%= ci.CAWSNotation %> ttl=<%= ci.Title %>>
                                      <EBdyU>
                                          <Pr id=<%= ci.Notation & "_U_Des" %> isx=<%= ci.IsDescriptionExcluded %>>
                                              <PrN>
                                                  <Txt>Description</Txt>
                                              </PrN>
                                              <PrV><%= objDescription %></PrV>
                                              <isExcluded><%= ci.IsDescriptionExcluded %></isExcluded>
                                              <isParked><%= ci.IsDescriptionParked %></isParked>
                                              <isVisible><%= ci.IsDescriptionVisible %></isVisible>
                                          </Pr>
                                      </EBdyU>
                                  </Ents>

                ' Only group elements go at the top level; subgroups, worksections and systems are
                ' added into this same element object further down, so they still reach the
                ' document.
                colEntsSortedByNodeMarker.Add(objItemEnts)

                ' strNodeMarker is reset at each level before its query runs, and each query is
                ' turned into a list with ToList at once, so later reassignments in the inner
                ' loops don't change lists already taken.
                strNodeMarker = ci.Notation

                Dim arrGroupSubGroups = (From csb In arrGroupsAndLowerWithSystems Where csb.CAWSNumberingLevel = ClassificationItem.enumCawsLevel.SubGroup AndAlso csb.Notation.StartsWith(strNodeMarker)).ToList

                For Each subGroup In arrGroupSubGroups
                    objDescription = Nothing

                    If Not String.IsNullOrEmpty(subGroup.Description) Then
                        objDescription = XElement.Parse(subGroup.Description, LoadOptions.PreserveWhitespace)
                    End If

                    Dim subGroupEnts = <Ents cde=<%= subGroup.CAWSNotation %> ttl=<%= subGroup.Title %>>
                                           <EBdyU>
                                               <Pr id=<%= subGroup.Notation & "_U_Des" %> isx=<%= subGroup.IsDescriptionExcluded %>>
                                                   <PrN>
                                                       <Txt>Description</Txt>
                                                   </PrN>
                                                   <PrV><%= objDescription %></PrV>
                                                   <isExcluded><%= subGroup.IsDescriptionExcluded %></isExcluded>
                                                   <isParked><%= subGroup.IsDescriptionParked %></isParked>
                                                   <isVisible><%= subGroup.IsDescriptionVisible %></isVisible>
                                               </Pr>
                                           </EBdyU>
                                       </Ents>

                    objItemEnts.Add(subGroupEnts)

                    strNodeMarker = subGroup.Notation

                    Dim arrSubGroupWorksections = (From cws In arrGroupsAndLowerWithSystems Where cws.CAWSNumberingLevel = ClassificationItem.enumCawsLevel.Worksection AndAlso cws.Notation.StartsWith(strNodeMarker)).ToList

                    For Each worksection In arrSubGroupWorksections
                        objDescription = Nothing

                        If Not String.IsNullOrEmpty(worksection.Description) Then
                            objDescription = XElement.Parse(worksection.Description, LoadOptions.PreserveWhitespace)
                        End If

                        Dim worksectionEnts = <Ents cde=<%= worksection.CAWSNotation %> ttl=<%= worksection.Title %>>
                                                  <EBdyU>
                                                      <Pr id=<%= worksection.Notation & "_U_Des" %> isx=<%= worksection.IsDescriptionExcluded %>>
                                                          <PrN>
                                                              <Txt>Description</Txt>
                                                          </PrN>
                                                          <PrV><%= objDescription %></PrV>
                                                          <isExcluded><%= worksection.IsDescriptionExcluded %></isExcluded>
                                                          <isParked><%= worksection.IsDescriptionParked %></isParked>
                                                          <isVisible><%= worksection.IsDescriptionVisible %></isVisible>
                                                      </Pr>
                                                  </EBdyU>
                                              </Ents>

                        subGroupEnts.Add(worksectionEnts)

                        strNodeMarker = worksection.Notation


                        'all systems here will come in node marker sort order
                        Dim arrSystems = (From st In arrChanged Where st.PrimaryClassificationItem.Notation.StartsWith(strNodeMarker) Order By st.SortNotation).ToList
                        ' Ordering by Notation and then SortOrder sets the final order; LINQ
                        ' ordering is stable, so systems equal on both keys keep the SortNotation
                        ' order from the query above.
                        Dim arrSystemsWithSortOrder = From ents In arrSystems Order By ents.Notation, ents.SortOrder

                        For Each ents As SystemEntity In arrSystemsWithSortOrder
                            ' Each system supplies its own scope XML, which is appended unchanged
                            ' under its worksection.
                            Dim objSystemEnts = ents.GetSystemScopeXML
                            worksectionEnts.Add(objSystemEnts)
                        Next
                    Next
                Next
            Next

            ' The empty default namespace keeps the page and its literal children in no namespace,
            ' which matches the empty-namespace Ent lookup below.
            Dim objDoc = <?xml version="1.0" encoding="utf-8"?>
                         <QUAVOVEXPage xmlns="">
                             <PInf>
                                 <Tpe>SCOPE</Tpe>
                                 <ClsT><%= ParentSpec.ProjectNumber %></ClsT>
                                 <Ttl><%= ParentSpec.Title %></Ttl>
                             </PInf>
                             <%= colEntsSortedByNodeMarker %>
                         </QUAVOVEXPage>

            If IncludeValidateInfo And arrSystemsGroupedChanged.Count > 0 Then
                For Each objEntContent In objDoc.Descendants(XName.Get("Ent", ""))
                    ' Each Ent element needs an ID child holding a GUID string; a missing or
                    ' malformed ID makes Guid.Parse throw.
                    Dim entID As Guid = Guid.Parse(objEntContent.Elements(XName.Get("ID", "")).Value)
                    Dim listUnchanged = (From tp In arrSystemsGroupedChanged Where tp = entID).ToList

                    ' A matched system gets a GetEmptyRoot element with the changed-system message
                    ' appended; unmatched Ent elements are left as they are.
                    If listUnchanged.Any Then
                        objEntContent.Add(ValidateActionMinimiser.GetEmptyRoot("System has changed", "This system has changes. Click the link to open the system."))
                    End If
                Next
            End If

            Return objDoc
        End Get

    End Property

    ''' <summary>
    ''' Must be set before XML is read, since XML reads it both to gather flagged systems and to
    ''' decide whether to annotate Ent elements.
    ''' </summary>
    Public Property IncludeValidateInfo As Boolean = False 'initialise to false. Can be set by the Contract Selection tree code or the Scope Export in DataMapper

    ''' <summary>
    ''' Starts at 1, and because it is a plain Integer, the CheckedOutLockCount getter always
    ''' returns a value.
    ''' </summary>
    Private m_intCheckedOutLockCount As Integer = 1

    Private m_entites As List(Of Entity)

    ''' <summary>
    ''' Private, so construction goes only through Instance; it records the specification and leaves
    ''' check-out state empty.
    ''' </summary>
    Private Sub New(ByVal specification As Specification)
        ParentSpec = specification
    End Sub

    Public Function UpdateCheckedOutInformation() As Boolean
        ' The OutlineSpec flag is the source of check-out state: True means a flag was found and
        ' its user, machine and timestamp were copied in, and False means all three were cleared
        ' to Nothing.
        Dim objScopeCheckOutInfo = ParentSpec.MultiplayerManager.GetFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.OutlineSpec)

        If objScopeCheckOutInfo IsNot Nothing Then
            CheckedOutUserId = objScopeCheckOutInfo.User
            CheckedOutMachine = objScopeCheckOutInfo.MachineName
            CheckedOutTime = objScopeCheckOutInfo.TimeStamp

            Return True
        Else
            CheckedOutUserId = Nothing
            CheckedOutMachine = Nothing
            CheckedOutTime = Nothing

            Return False
        End If
    End Function

    Public Overridable Property CheckedOutUserId As String Implements ICheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them leaves the stored value unchanged.
            If value <> m_strCheckedOutUserId Then
                Dim objOldUserId As String = m_strCheckedOutUserId
                m_strCheckedOutUserId = value
            End If
        End Set
    End Property
    Private m_strCheckedOutUserId As String
    Public Overridable Property CheckedOutMachine As String Implements ICheckOutable.CheckedOutMachine
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(value As String)
            ' As with the user ID, Nothing and an empty string count as equal here, so only a real
            ' change of machine name is stored.
            If value <> m_strCheckedOutMachine Then
                Dim objOldMachine As String = m_strCheckedOutMachine
                m_strCheckedOutMachine = value
            End If
        End Set
    End Property
    Private m_strCheckedOutMachine As String
    Public Property CheckedOutTime As Date? Implements ICheckOutable.CheckedOutTime
        Get
            Return m_objCheckedOutTime
        End Get
        Set(value As Date?)
            ' Nullable Equals treats two Nothing values as equal and otherwise compares the dates,
            ' so only a real change is stored.
            If m_objCheckedOutTime.Equals(value) = False Then
                Dim objOldTime As Date? = m_objCheckedOutTime
                m_objCheckedOutTime = value
            End If
        End Set
    End Property
    Private m_objCheckedOutTime As Date?

    Public Property CheckedOutLockCount As Integer? Implements ICheckOutable.CheckedOutLockCount
        Get
            Return m_intCheckedOutLockCount
        End Get
        Set(value As Integer?)
            If m_intCheckedOutLockCount.Equals(value) = False Then
                Me.m_intCheckedOutLockCount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both arguments are ignored; every call only marks the view model dirty.
    ''' </summary>
    Public Overrides Sub Update(Optional ByVal objEditorIDs As List(Of Guid) = Nothing, Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        IsDirty = True
    End Sub

    Public Sub SetNotDirty()
        ' Dirty state is cleared only when the save list has no pending items for the scope
        ' editor, so a queued save keeps IsDirty True.
        If ParentSpec.SaveListManager.HasSaveItems(ParentSpec.ScopeEditorID) = False Then
            IsDirty = False
        End If
    End Sub

End Class
