Imports System.Windows.Forms
Imports System.Xml.Linq

Partial Public Class Schedule
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable

    ''' <summary>
    ''' These values are stored in ScheduleType as an Integer, and GetScheduleInstanceType casts
    ''' them back.
    ''' </summary>
    Public Enum ScheduleTypes
        SystemOutline = 0
        Product = 1
    End Enum

#Region "Members"


    Private m_objScheduleID As Guid
    Private m_strTitle As String
    Private m_bIsVertical As Boolean?
    Private m_intScheduleType As Integer?
    Private m_strReferenceID As String
    Private m_strCreatedUserID As String
    Private m_objCreatedDate As Date?
    Private m_strModifiedByUserID As String
    Private m_objModifiedByDate As Date?
    Private m_strCheckedOutUserID As String
    Private m_objCheckedOutDate As Date?
    Private m_strCheckedOutMachine As String
    Private m_bExcluded As Boolean
    Private m_strCawsNotation As String
    Private m_objRootNode As TreeNode
#End Region

#Region "Properties"
    ''' <summary>
    ''' Shadows hides the base member by name, so code holding this object as QUAVOVEXSpecObject
    ''' reaches the base ScheduleID, not this field.
    ''' </summary>
    Public Shadows Property ScheduleID As Guid
        Get
            Return m_objScheduleID
        End Get
        Set(value As Guid)
            If value <> m_objScheduleID Then
                Dim objOldValue = m_objScheduleID
                m_objScheduleID = value
                Me.OnPropertyChanged("ScheduleID", objOldValue)
            End If
        End Set
    End Property

    Public Shadows Property Title As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            ' The VB string comparison treats Nothing and "" as equal, so changing between
            ' them raises no property change.
            If value <> m_strTitle Then
                Dim objOldValue = m_strTitle
                m_strTitle = value
                Me.OnPropertyChanged("Title", objOldValue)
            End If
        End Set
    End Property

    Public Property IsVertical As Boolean?
        Get
            Return m_bIsVertical
        End Get
        Set(value As Boolean?)
            ' Nullable Equals treats two Nothing values as equal, and Nothing as different
            ' from False.
            If Not m_bIsVertical.Equals(value) Then
                Dim objOldValue = m_bIsVertical
                m_bIsVertical = value
                Me.OnPropertyChanged("IsVertical", objOldValue)
            End If
        End Set
    End Property

    Public Overrides Property IsExcluded() As Boolean
        Get
            Return Me.Excluded
        End Get
        Set(value As Boolean)
            ' Forwards to Excluded, so both names share one field and changes are reported as
            ' "Excluded".
            Me.Excluded = value
        End Set
    End Property

    Public Shadows Property Excluded As Boolean
        Get
            Return m_bExcluded
        End Get
        Set(value As Boolean)
            If Not m_bExcluded.Equals(value) Then
                Dim objOldValue = m_bExcluded
                m_bExcluded = value
                Me.OnPropertyChanged("Excluded", objOldValue)
            End If
        End Set
    End Property

    Public Property ScheduleType As Integer?
        Get
            Return m_intScheduleType
        End Get
        Set(value As Integer?)
            If Not m_intScheduleType.Equals(value) Then
                Dim objOldValue = m_intScheduleType
                m_intScheduleType = value
                Me.OnPropertyChanged("ScheduleType", objOldValue)
            End If
        End Set
    End Property

    Public Property CAWSNotation As String
        Get
            ' Never returns Nothing, so callers can compare or concatenate without a null
            ' check.
            If Me.m_strCawsNotation Is Nothing Then Return ""
            Return Me.m_strCawsNotation
        End Get
        Set(value As String)
            If value <> Me.m_strCawsNotation Then
                Dim objOldValue = m_strCawsNotation
                Me.m_strCawsNotation = value
                'CAWSNotation is only used in the working schedule.
                'Noo need to update the DB : )
                Me.OnPropertyChanged("CAWSNoation", objOldValue)
            End If
        End Set
    End Property

    Public Shadows Property ReferenceID As String
        Get
            Return m_strReferenceID
        End Get
        Set(value As String)
            If value <> m_strReferenceID Then
                Dim objOldValue = m_strReferenceID
                m_strReferenceID = value
                Me.OnPropertyChanged("ReferenceID", objOldValue)
            End If
        End Set
    End Property

    Public Shadows Property CreatedUserID As String
        Get
            Return m_strCreatedUserID
        End Get
        Set(value As String)
            If value <> m_strCreatedUserID Then
                Dim objOldValue = m_strCreatedUserID
                m_strCreatedUserID = value
                Me.OnPropertyChanged("CreatedUserID", objOldValue)
            End If
        End Set
    End Property

    Public Shadows Property CreatedDate As Date?
        Get
            Return m_objCreatedDate
        End Get
        Set(value As Date?)
            If Not m_objCreatedDate.Equals(value) Then
                Dim objOldValue = m_objCreatedDate
                m_objCreatedDate = value
                Me.OnPropertyChanged("CreatedDate", objOldValue)
            End If
        End Set
    End Property

    Public Shadows Property ModifiedByUserID As String
        Get
            Return m_strModifiedByUserID
        End Get
        Set(value As String)
            If value <> m_strModifiedByUserID Then
                Dim objOldValue = m_strModifiedByUserID
                m_strModifiedByUserID = value
                Me.OnPropertyChanged("ModifiedByUserID", objOldValue)
            End If
        End Set
    End Property

    Public Shadows Property ModifiedByDate As Date?
        Get
            Return m_objModifiedByDate
        End Get
        Set(value As Date?)
            If Not m_objModifiedByDate.Equals(value) Then
                Dim objOldValue = m_objModifiedByDate
                m_objModifiedByDate = value
                Me.OnPropertyChanged("ModifiedByDate", objOldValue)
            End If
        End Set
    End Property

    Public Property CheckedOutUserId As String Implements ICheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserID
        End Get
        Set(value As String)
            ' Checkout fields change without OnPropertyChanged, unlike the other properties.
            If value <> m_strCheckedOutUserID Then
                Dim objOldValue = m_strCheckedOutUserID
                m_strCheckedOutUserID = value
            End If
        End Set
    End Property

    Public Property CheckedOutTime As Date? Implements ICheckOutable.CheckedOutTime
        Get
            Return m_objCheckedOutDate
        End Get
        Set(value As Date?)
            If Not m_objCheckedOutDate.Equals(value) Then
                Dim objOldValue = m_objCheckedOutDate
                m_objCheckedOutDate = value
            End If
        End Set
    End Property

    Public Property CheckedOutMachine As String Implements ICheckOutable.CheckedOutMachine
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(value As String)
            If value <> m_strCheckedOutMachine Then
                Dim objOldValue = m_strCheckedOutMachine
                m_strCheckedOutMachine = value
            End If
        End Set
    End Property

    <Obsolete("Unused in this class. Remove from interface?")>
    Public Property CheckedOutLockCount As Integer? Implements ICheckOutable.CheckedOutLockCount
        Get
            ' Always reads as Nothing, and assigned values are discarded.
            Return Nothing
        End Get
        Set(value As Integer?)
        End Set
    End Property
#End Region


#Region " Read Only Properties "

    Public ReadOnly Property UpdateInfoText As String
        Get
            Dim strReturn = String.Empty
            If Me.ModifiedByDate.HasValue Then
                If Not String.IsNullOrEmpty(Me.ModifiedByUserID) Then
                    ' A "/" in a custom format is the culture's date separator, so the order
                    ' is day, month, year, but the separator may not be a slash.
                    strReturn = Me.ModifiedByDate.Value.ToString("dd/MM/yyyy") & " " & Me.ModifiedByUserID
                Else
                    strReturn = Me.ModifiedByDate.Value.ToString("dd/MM/yyyy")
                End If
            End If
            Return strReturn
        End Get
    End Property

    Private ReadOnly Property CreatedInfoText As String
        Get
            Dim strReturn = String.Empty
            If Me.CreatedDate.HasValue Then
                If Not String.IsNullOrEmpty(Me.CreatedUserID) Then
                    ' The created text puts the user ID on a new line, while the modified text
                    ' uses a space.
                    strReturn = Me.CreatedDate.Value.ToString("dd/MM/yyyy") & Environment.NewLine & Me.CreatedUserID
                Else
                    strReturn = Me.CreatedDate.Value.ToString("dd/MM/yyyy")
                End If
            End If
            Return strReturn
        End Get
    End Property

    ''' <summary>
    ''' Get the total number of schedule link records
    ''' This is only used in the XML handling
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LinkCount As Integer
        Get
            ' Counts only non-excluded links; GetScheduleLinks itself also returns excluded
            ' ones.
            Return Me.GetScheduleLinks.Where(Function(sli) Not sli.Excluded).Count
        End Get
    End Property


#End Region


    Private Property RootNode As TreeNode
        Get
            Return m_objRootNode
        End Get
        Set(value As TreeNode)
            m_objRootNode = value
        End Set
    End Property

#Region "Business methods"

    Public Shared Shadows Function CreateSchedule(ByVal objParent As Specification, ByVal type As ScheduleTypes) As Schedule
        'Creates a new schedule and a default root node:
        Dim objNewSchedule As New Schedule
        ' Each value goes through its setter, so each raises a property change before
        ' ParentSpec is set.
        objNewSchedule.ScheduleID = Guid.NewGuid
        objNewSchedule.CreatedDate = Date.Now
        objNewSchedule.IsVertical = True
        objNewSchedule.IsExcluded = False
        objNewSchedule.IsDirty = True
        objNewSchedule.ScheduleType = type

        ' Without a logged-in user, CreatedUserID stays Nothing and CreatedInfoText shows only
        ' the date.
        If QUAVOVEXSpecMan.LoggedInUser IsNot Nothing Then
            objNewSchedule.CreatedUserID = QUAVOVEXSpecMan.LoggedInUser.UserID
        End If

        objNewSchedule.ParentSpec = objParent

        Return objNewSchedule

    End Function

    Public Sub SyncScheduleLinks()
        'this wil make sure that the entity count and the schedule link are the same

        'get whatever current links there are
        Dim shLinks As Entity()
        Dim ents As Entity()
        Try

            shLinks = Me.GetScheduleLinks.Select(Function(schedLink) schedLink.EntityLink).ToArray

            ents = Me.GetScheduleEntities

            ' Links are added only when entities outnumber links, so equal counts with
            ' different members are left alone. Excluded links count toward the total.
            If ents.Count > shLinks.Count Then
                ' Except relies on Entity equality and hashing to find the unlinked entities.
                Dim diff = ents.Except(shLinks)

                For Each ent In diff
                    Me.LinkWithEntities(ent, Nothing, SaveListItemType.Structural)
                Next

            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so links added before a failure stay in place.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("There wasa problem syncing entities to schedule links: {0}", ex.ToString))
        End Try

    End Sub

    Public Sub LinkWithAllEntities(ByVal objClassificationItem As ClassificationItem, Optional ByVal bFireCreateNotification As Boolean = False)

        'Creates a link between an entity and the Schedule.
        Me.m_strCawsNotation = objClassificationItem.CAWSNotation


        ' The CAWS notation is written to the field directly above, so no property change is
        ' raised for it.
        Dim objEntities = objClassificationItem.GetEntities
        For Each objEntity In objEntities

            'isSystem sched should not be excluded
            Me.IsExcluded = False

            'Mark the schedule as dirty.
            If Not Me.IsDirty Then Me.IsDirty = True
            'Check to see if there is already a link for this entity
            'bail out if we've already got one.
            Dim blnAlreadyHasScheduleLink As Boolean = False
            For Each objScheduleLink In objEntity.GetScheduleLinks
                ' Only the first link to this schedule is considered. An excluded one is
                ' re-included and saved as an editor change.
                If objScheduleLink.ScheduleID.Equals(Me.ScheduleID) Then
                    'yes we abandon moment
                    If objScheduleLink.IsExcluded Then
                        'the link is excluded, we're taking it back!
                        objScheduleLink.IsExcluded = False
                        objScheduleLink.Update(New List(Of Guid) From {Me.ScheduleID}, SaveListItemType.Editor)
                        blnAlreadyHasScheduleLink = True
                    Else
                        blnAlreadyHasScheduleLink = True
                    End If
                    Exit For
                End If
            Next

            If Not blnAlreadyHasScheduleLink Then
                ' A new link raises the entity update here and again below, so a newly linked
                ' entity posts two updates.
                Dim objNewScheduleLink As New ScheduleLinkInfo(objEntity, Me)
                objNewScheduleLink.Add(True, New List(Of Guid) From {Me.ScheduleID}, SaveListItemType.Editor)
                'Raise an Entity update notification so that the mapper can handle the save
                objEntity.RaiseUpdateNotification()
            End If

            'we get the parent Ids and add stuff to the savequeue
            Dim sysIds = objEntity.GetParentSystemIDs
            ' Entities with parent systems queue the editor ID under each parent system;
            ' otherwise it goes under the entity itself.
            If sysIds.Count > 0 Then
                For Each sysId In sysIds
                    Me.ParentSpec.SaveListManager.AddEditorIdToExistingSaveListItems(sysId, Me.ScheduleID)
                Next
            Else
                'add the editor id to the existing saveQ Items
                'This will also remove the entity from the save structure queue
                Me.ParentSpec.SaveListManager.AddEditorIdToExistingSaveListItems(objEntity.EntityID, Me.ScheduleID)
            End If

            objEntity.RaiseUpdateNotification()
        Next

        'Update the schedule and fire create notification
        Me.RaiseUpdateNotification()

        ' The update notification above always fires, even when no entity was linked, but the
        ' add notification fires only on request.
        If bFireCreateNotification Then
            Me.RaiseAddNotification()
        End If

    End Sub

    Public Sub LinkWithEntities(ByVal objEntity As Entity, ByVal editorIds As List(Of Guid), ByVal saveListType As SaveListItemType)

        'Creates a link between an entity and the Schedule.

        If m_strCawsNotation = "" Then Me.m_strCawsNotation = objEntity.CAWSNotation

        If objEntity.GetScheduleLinks.Any(Function(f) f.ScheduleID = m_objScheduleID) Then
            For Each objScheduleLink In objEntity.GetScheduleLinks
                If objScheduleLink.ScheduleID = m_objScheduleID Then
                    objScheduleLink.IsExcluded = False
                    objScheduleLink.Update(editorIds, saveListType)
                    ' Returning here skips the schedule Update at the end, so only the link is
                    ' saved and notified.
                    Return
                End If
            Next
        Else
            Dim objNewScheduleLink As New ScheduleLinkInfo(objEntity, Me)
            objNewScheduleLink.Add(True, editorIds, saveListType)

            objEntity.RaiseUpdateNotification()
        End If

        'Update the schedule
        Me.Update(editorIds, saveListType)

    End Sub

    Public Sub UnscheduleAll()

        ' An excluded schedule keeps its links untouched.
        If Not Me.IsExcluded Then
            'Unschedule the schedule links for each item in this business item.
            For Each objScheduleLink In Me.GetScheduleLinks
                ' Removal is soft (hardRemove and removeFromCache are False) and structural.
                ' Both the link and its entity raise updates afterwards.
                objScheduleLink.Remove(New List(Of Guid) From {Me.ScheduleID}, True, False, False)
                objScheduleLink.RaiseUpdateNotification()
                objScheduleLink.EntityLink.RaiseUpdateNotification()
            Next
        End If

    End Sub

    Public Overrides Sub Remove(ByVal objEditorIDs As List(Of Guid), ByVal isStructural As Boolean, Optional ByVal hardRemove As Boolean = False, Optional ByVal removeFromCache As Boolean = False)
        ' Base removal runs first; the modified stamp, structure save and notifications follow
        ' it.
        MyBase.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)
        'sets the modified date info
        Me.ModifiedByDate = Date.Now
        Me.ModifiedByUserID = UserUtility.LoggedInUserID

        'saves the structure of the parent specification
        If Me.IsPersisted AndAlso isStructural Then
            Me.ParentSpec.SaveListManager.SaveStructure()
        End If

        'updates and deletes!
        Me.RaiseUpdateNotification()
        Me.RaiseDeleteNotification()
    End Sub


#End Region

    Public Function GetScheduleInstanceType() As ScheduleTypes

        ' The type is derived once from the first link in entity sort order and cached in the
        ' field without a property change. With no links, the field stays without a value.
        If Not Me.m_intScheduleType.HasValue Then
            'gets the link records
            'check what type of entity it's linked to
            'if the entity is a SystemOutline type, we know that the schedule will be the system outline
            Dim objLinks = Me.GetScheduleLinks
            If objLinks.Any Then
                ' A first entity of any type other than SystemOutline makes this a Product
                ' schedule.
                Dim type As [Entity].enumEntityType = objLinks(0).EntityLink.Type
                If type = [Entity].enumEntityType.SystemOutline Then
                    m_intScheduleType = ScheduleTypes.SystemOutline
                Else
                    m_intScheduleType = ScheduleTypes.Product
                End If
            End If
        End If
        Return CType(m_intScheduleType.GetValueOrDefault, ScheduleTypes)

    End Function

    Public Property IncludeValidateInfo As Boolean = False


#Region "XML"
    Public ReadOnly Property ScheduleXML As XDocument
        Get
            Return Me.GetScheduleXML()
        End Get
    End Property

    ''' <summary>
    ''' Returns the schedule xml for the classification table  
    ''' NOTE: Entities that are excluded should NOT be included in the schedule
    ''' NOTE: Entity may have already been checked in (validate or summary schedule)
    ''' </summary>
    ''' <param name="objEntities"></param>
    ''' <param name="objEntitiesElement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetScheduleTableXML(ByVal objEntities As List(Of Entity), ByVal objEntitiesElement As Xml.Linq.XElement) As Xml.Linq.XElement
        'build the entities element

        'builds a list of the used by schedule items, if parent, used by = parent entity+ it's parent def e.g. Supplier B, else parent entity title
        Dim lstUsedBy As New List(Of XElement)
        'gets this specific schedule's entities from the entities XElement
        Dim entities = (From e In objEntities Where Not e.IsExcluded).ToArray
        Dim lstSuffixes As New List(Of XElement) 'a list of Entity maps for the keyword xml
        Dim objUsedBy As XElement

        ' Only non-excluded entities reach this loop, so suffixes, used-by entries and keyword
        ' values all describe the same entities in the same order.
        For Each e As [Entity] In entities
            lstSuffixes.Add(<EntitySuffix id=<%= e.EntityID %> isParked=<%= e.IsParked %>><%= e.Suffix %></EntitySuffix>)
            'looks for matching Ent elements in the entitiesElement that are parented by this entity
            Dim strEntId As String = e.EntityID.ToString
            Dim SchedentElement = objEntitiesElement.Descendants("Ent").
                                Where(Function(ent) ent.<ID>.Value = strEntId).
                                FirstOrDefault
            If Not SchedentElement Is Nothing Then
                'looks for a parent
                SchedentElement = SchedentElement.Descendants("PEnts").FirstOrDefault
                ' Nothing is added when the entity has no PEnts element, which keeps this list
                ' aligned with lstSuffixes for the horizontal layout. An entity with no Ent
                ' element adds no entry at all.
                lstUsedBy.Add(SchedentElement)
            End If
        Next


        'appends replaces type name at end of string with " type <typeName>"
        'used for name that are of type e.g. Used By: Supplier A type 5
        'this is for validate!
        For Each u As XElement In lstUsedBy
            If Not u Is Nothing Then

                For Each uChild In u.Elements

                    ' The Contains test is case-sensitive, and only the final character of Txt
                    ' is appended after " type ". For example, a Txt ending in "type 5" under
                    ' parent title "Supplier A" gives "Supplier A type 5".
                    If uChild.<Txt>.Value.Contains("type") Then
                        'add "type and number" to the end of the text
                        objUsedBy = <SchedUsedByTitle><%= uChild.<parentEntityTitle>.Value & " type " & uChild.<Txt>.Value.Last %></SchedUsedByTitle>
                    Else
                        objUsedBy = <SchedUsedByTitle><%= uChild.<parentEntityTitle>.Value %></SchedUsedByTitle>
                    End If
                    'Adds the Used By element
                    uChild.Add(objUsedBy)
                Next
            End If
        Next

        'builds the Header element
        'gets the CheckoutDate but truncates the time element
        Dim objHeader As XElement = <Header>
                                            <Title><%= Me.Title %></Title>
                                            <SchedID><%= Me.ScheduleID.ToString %></SchedID>
                                            <IsVertical><%= Me.IsVertical %></IsVertical>
                                            <Ref></Ref>
                                            <Created><%= Me.CreatedInfoText %></Created>
                                            <Modified><%= Me.UpdateInfoText %></Modified>
                                            <CheckedOut><%= If(Not Me.CheckedOutTime.HasValue, "", Me.CheckedOutTime.Value.ToString("d")) %><%= " " & Me.CheckedOutUserId %></CheckedOut>
                                        </Header>


        Dim objKeywordList As XElement = Me.GetScheduleKeywordList(entities, objEntitiesElement)


        ' The test covers every passed entity, excluded ones included. An empty list, or one
        ' with only SystemOutline entities, gives isSystem true.
        Dim nodeSuffix = objEntities.Any(Function(e) e.Type <> Entity.enumEntityType.SystemOutline)

        Dim ci = ""

        Dim objHorizontal As XElement = <Horizontal/>
        ' IsVertical Nothing counts as vertical here, and vertical output carries an empty
        ' Horizontal element.
        If Not Me.IsVertical Then
            'Get the output header for the Horizontal orientation.
            objHorizontal = Me.AddHorizontalData(lstSuffixes, lstUsedBy, objKeywordList)
        End If

        Dim objScheduleElement As XElement = <Sched isSystem=<%= Not nodeSuffix %> ci=<%= ci %>>
                                                     <%= objHeader %>
                                                     <Entities><%= lstSuffixes %></Entities>
                                                     <UsedBy><%= lstUsedBy %></UsedBy>
                                                     <%= objKeywordList %>
                                                     <%= objHorizontal %>
                                                 </Sched>

        Return objScheduleElement

    End Function


    Private Function GetScheduleKeywordList(ByVal objEntities As [Entity](), ByVal objEntitiesElement As XElement) As XElement
        Dim lstUniqueKeywords As New Dictionary(Of String, Keyword)
        'NOTE: Do not change the use of Generic dictionary collections here as order IS important.
        Dim objKeywordValues As New Dictionary(Of String, List(Of XElement))

        'create root node and add it to the treeview.
        RootNode = New TreeNode("ROOT")

        'Get the keywords from the entities and ensure that we're
        For Each objEntity As [Entity] In objEntities
            Me.GetUniqueKeywords(objEntity.GetFirstLevelKeywords, lstUniqueKeywords, RootNode)

        Next
        'We have a dictionary containing all of the keywords so go through and  get the values.
        For Each objKeyword As Keyword In lstUniqueKeywords.Values
            'Add a key value pair for the keyword and a list of values
            If Not objKeywordValues.ContainsKey(objKeyword.QUAVOVEXKeywordID) Then
                'check this against all entities, if not there add and NILL, they do not have a value for the keywords
                objKeywordValues.Add(objKeyword.QUAVOVEXKeywordID, New List(Of XElement))
            End If
        Next

        Dim objParentEntityElement As XElement


        For Each objEnt In objEntities

            Dim strEntId = objEnt.EntityID.ToString
            'get the <Ent> element for the current entity.
            objParentEntityElement = (From ents In objEntitiesElement.Descendants("Ent") Where ents.<ID>.Value = strEntId).First

            For Each keyValue In objKeywordValues

                Dim objKeywordElement = (From kw In objParentEntityElement.Descendants("Pr") Where kw.<quavovexKeywordID>.Value = keyValue.Key).FirstOrDefault

                Dim valueList = objKeywordValues(keyValue.Key)

                If Not objKeywordElement Is Nothing Then
                    'ignores if there is no value for this entity!
                    objKeywordElement.Add(<entityID><%= strEntId %></entityID>)
                    valueList.Add(objKeywordElement)
                Else
                    ' Every value list gets exactly one entry per entity, in entity order, so
                    ' columns line up. For example, three entities and two keywords give two
                    ' lists of three entries each, with Empty fillers where an entity has no
                    ' value.
                    valueList.Add(<Pr><Empty/></Pr>)
                End If
            Next
        Next

        ' We have all of the keywords parsed.  Go through and get the values.
        Dim objKeywords As New XElement(<Keywords></Keywords>)
        Me.ParseKeywords(RootNode, objKeywords, objKeywordValues)


        Return objKeywords

    End Function

    Private Sub GetUniqueKeywords(ByVal objKeywords As Keyword(), ByVal objUniqueKeywords As Dictionary(Of String, Keyword), ByVal objParentNode As TreeNode)
        'Every keyword we come across will become a new treeview node on this schedule.
        'Read every keyword recursively
        For Each objKeyword As Keyword In objKeywords

            ' A keyword already met anywhere earlier is neither added again nor walked. Each
            ' keyword therefore appears once, at its first depth-first position, and a keyword
            ' that lists an ancestor as a child cannot recurse forever.
            If objUniqueKeywords.ContainsKey(objKeyword.QUAVOVEXKeywordID) Then
                'We have this keyword already and should end the current branch.
            Else
                'Add a new unique keyword and find its children.
                objUniqueKeywords.Add(objKeyword.QUAVOVEXKeywordID, objKeyword)
                'Add a branch to tree
                Dim objChildNode As New TreeNode
                objChildNode.Tag = objKeyword
                objParentNode.Nodes.Add(objChildNode)

                'Add the child keywords to outstanding keywords that need to be looked at.
                Dim objChildKeywords = objKeyword.GetChildKeywords(False).ToArray
                'Recursively call this sub to read the next branch.
                If objChildKeywords.Any Then
                    Me.GetUniqueKeywords(objChildKeywords, objUniqueKeywords, objChildNode)
                End If

            End If

        Next

    End Sub

    Private Sub ParseKeywords(ByVal objParentNode As TreeNode, ByRef objKeywords As XElement, ByVal objKeywordValues As Dictionary(Of String, List(Of XElement)))
        For Each objChildSubNode As TreeNode In objParentNode.Nodes
            'Just making the code easier to read.
            Dim objKeyword As Keyword = CType(objChildSubNode.Tag, Keyword)
            'member of the XML is on by default
            'If the depth of the node <Depth> > 1 there are child keywords
            Dim objChildKeywords As XElement = <ChildKeywords></ChildKeywords>
            'crude bludge to reset the reference for each run...
            Dim blnIsParked As Boolean
            Dim blnIsExcluded As Boolean
            Dim blnIsComponent As Boolean

            ' Children are built first into objChildKeywords, which is then nested inside this
            ' keyword's element. If this keyword has no entry in objKeywordValues, the built
            ' children are dropped with it.
            If objChildSubNode.Nodes.Count > 0 Then
                Me.ParseKeywords(objChildSubNode, objChildKeywords, objKeywordValues)
            End If

            ' The flags start as parked and excluded and only values clear them, so a keyword
            ' whose values are all Empty fillers comes out parked and excluded.
            blnIsParked = True
            blnIsExcluded = True
            blnIsComponent = False

            'Parse out the current set of values for the keyword
            If objKeywordValues.ContainsKey(objKeyword.QUAVOVEXKeywordID) Then

                For Each kwElement In objKeywordValues(objKeyword.QUAVOVEXKeywordID)
                    ' The loop stops as soon as both flags are cleared, so only values seen up
                    ' to that point can set isComponent.
                    If kwElement.@iscomp = "true" Then
                        'If there is at least one entity that has a value for a component keyword
                        'then all entities have that value and they may be marked as components of the current node.
                        blnIsComponent = True
                    End If
                    'If there is at least one entity that has a value that is not excluded, then
                    'the value should not be excluded

                    If kwElement.<isExcluded>.Value = "false" Then
                        blnIsExcluded = False
                    End If
                    'If there is at least one entity that has a value that is not parked, then
                    'the value should not be parked
                    If kwElement.<isParked>.Value = "false" Then
                        blnIsParked = False
                    End If
                    'If values are parked and excluded for all entities for this keyword, 
                    'then do not pass values to the client
                    'This needs to change for including compliant keywords in the schedule
                    If Not (blnIsParked OrElse blnIsExcluded) Then
                        Exit For
                    End If
                Next

                objChildKeywords = <Keyword id=<%= objKeyword.KeywordID %> quavovexKeywordID=<%= objKeyword.QUAVOVEXKeywordID %> isParked=<%= blnIsParked %> isExcluded=<%= blnIsExcluded %> isComponent=<%= blnIsComponent %>>
                                           <Name><%= objKeyword.KeywordName %></Name>
                                           <Values><%= objKeywordValues(objKeyword.QUAVOVEXKeywordID) %></Values>
                                           <%= objChildKeywords %>
                                       </Keyword>

                objKeywords.Add(objChildKeywords)
            End If
        Next

    End Sub

    Private Function AddHorizontalData(ByVal objSuffixes As List(Of XElement), ByVal objUsedBy As List(Of XElement), ByVal objKeywords As XElement) As XElement
        Try
            'clones the keywords element from the 'vertical' schedule
            Dim objVertKeywords As XElement = XElement.Parse(objKeywords.ToString)

            'duplicates the Entities list
            Dim objSuffixesCln As New List(Of XElement)

            For Each suffix As XElement In objSuffixes
                objSuffixesCln.Add(XElement.Parse(suffix.ToString))
            Next

            Dim x As New XElement("Horizontal")
            Dim objHoriz As XElement = x 'this is the root node

            'we insert the clone of the vertical keyword collection which will be mangled later
            objHoriz.Add(objVertKeywords)

            Dim blnUsedBy As Boolean = False

            'figure out whether there's actual used by information
            For Each u In objUsedBy
                If Not u Is Nothing Then
                    blnUsedBy = True
                    Exit For
                End If
            Next

            ' The Shared by column is added only when at least one entity had a PEnts element,
            ' and it goes first in the top-level Keywords of the copy.
            If blnUsedBy Then
                'the 'Used By' is handled as a fake keyword

                Dim objVertKeys As XElement = objHoriz.Descendants("Keywords").FirstOrDefault

                'creates a 'fake' keyword
                x = <Keyword id="UsedBy" quavovexKeywordID="UsedBy" isParked="false" isExcluded="false" isComponent="false">
                            <Name>Shared by</Name>
                            <ChildKeywords></ChildKeywords>
                        </Keyword>
                'Inserts the new keyword at the front of the child keyword list, not in the orginal element 
                objVertKeys.AddFirst(x)
            End If


            Dim childKeywordCount As Integer
            ' Depth counts ChildKeywords nesting and stops at 3, so a tree nested four levels
            ' deep still reports 3.
            If objHoriz.Descendants("ChildKeywords").Elements("Keyword").Any Then
                If objHoriz.Descendants("ChildKeywords").Elements("Keyword").Descendants("ChildKeywords").Elements("Keyword").Any Then
                    childKeywordCount = 3
                Else
                    childKeywordCount = 2
                End If
            Else
                childKeywordCount = 1
            End If

            'sets the value of the Depth element xattribute
            objHoriz.SetAttributeValue("depth", childKeywordCount)

            'Now we remove all (for the horizontal orientation) unneeded child elements
            objHoriz.Descendants("Values").Remove()

            'Determine the horizontal column count of each keyword that has child keywords.
            For Each objKW In objHoriz.Descendants("Keyword")
                If objKW.Elements("ChildKeywords").Elements.Any Then
                    'Check whether this node will appear on the output at all (7-10 rows put this into the schedule.
                    'If entities have values for down at this depth 2-6 then there will be more than 1 column in the output.
                    Dim c As Integer
                    ' Worked count: a non-component parent starts at 1, a non-component leaf
                    ' child adds 1, and a component child with three children adds 0 plus 3,
                    ' giving 5. Only grandchildren are counted, not deeper levels.
                    If CBool(objKW.@isComponent) Then
                        c = 0
                    Else
                        c = 1
                    End If
                    For Each objChildKW In objKW.Elements("ChildKeywords").Elements
                        If Not CBool(objChildKW.@isComponent) Then
                            c += 1
                        ElseIf Not objChildKW.Elements("ChildKeywords").Elements.Any Then
                            c += 1
                        End If

                        If objChildKW.<ChildKeywords>.Elements.Any Then
                            c += objChildKW.<ChildKeywords>.Elements.Count
                        End If
                    Next

                    'Add text horizontal column count.
                    objKW.SetAttributeValue("cols", c)
                End If
            Next

            'Seperate list of keywords to check that are only the top 2 levels (1st level has headers 2nd level will have keywords which we will have to locate during output.
            Dim lstUniqueKeywordIDs As List(Of String) = (From kw In objHoriz.Descendants("Keyword") Where kw.@isExcluded = "false" Select kw.<Name>.Value).ToList


            'Add the container element for the suffixes
            'uses the the dimensional variance between vertical and horizontal schedules
            'to duplicate elements
            Dim objEntSuffixes As XElement = <Entities/>
            objEntSuffixes.Add(objSuffixesCln)
            objHoriz.Add(objEntSuffixes)

            Dim suffixCount As Integer = 0

            'collects the suffixes and the respective SORT and CAWS 'Values' nodes in the vertical and horizontal schedules
            'they are aligned by normal iteration
            For Each suffix In objEntSuffixes.Elements

                Dim objKeywordsClone As New XElement(<Keywords></Keywords>)
                Dim objEntValues As New Dictionary(Of String, List(Of XElement))

                ' The suffix text moves into rwName and the element text is cleared, so the
                ' used-by entry and keyword copy are added as children without mixed text.
                suffix.SetAttributeValue("rwName", suffix.Value) 'this is used for detirmining the row header name
                suffix.Value = ""
                'Add the next usedBy xelement back into the suffixes collection.
                If blnUsedBy Then
                    ' Used-by entries are taken by position, so lstUsedBy must hold exactly
                    ' one entry per suffix, in the same entity order. A missing Ent element
                    ' for one entity shifts every later row onto the wrong used-by entry, or
                    ' runs past the end into the catch below.
                    suffix.Add(objUsedBy(suffixCount))
                    suffixCount += 1
                End If

                'grab the id of the current suffix, and use it to filter out all 'pr' entities on OUR row
                'all other pr elements will be deleted, in order to remove them from the parsing routine
                Dim suffixId As String = suffix.@id
                ' Each row gets a fresh copy of the vertical keywords, not the horizontal
                ' copy, so it has no fake used-by keyword and still carries its Values.
                suffix.Add(XElement.Parse(objKeywords.ToString))

                'gets all pr elements (=values) not pertaining to THIS entity
                'the single one belonging to the entity we are building the sub-schedule for here (or rather, row)
                'will remain in the element
                Dim removedPrList As List(Of XElement) = (From pr In suffix.Descendants("Pr") Where Not pr.<entityID>.Value = suffixId).ToList
                For Each removedPr In removedPrList
                    removedPr.Remove()
                Next

                For Each pr In (From prVal In objKeywords.Descendants("Pr") Where prVal.<entityID>.Value = suffixId).ToList
                    Dim prId As String = pr.@id
                    If Not objEntValues.ContainsKey(prId) Then objEntValues.Add(prId, New List(Of XElement))
                    objEntValues.Item(prId).Add(pr)
                Next

                'Call ParseKeywords to add the Values nodes to the structure
                Me.ParseKeywords(RootNode, objKeywordsClone, objEntValues)

                'Change elements to new column offset format
                For Each kw In suffix.Descendants("Keyword").ToList

                    kw.Name = "KwVal"

                    'adds empty fillers to keywords missing values for entities
                    If kw.Elements("Values").FirstOrDefault.IsEmpty Then
                        Dim objValuesElement As XElement = kw.Elements("Values").FirstOrDefault
                        Dim objEmptyValue As XElement = <Pr><Empty/></Pr>
                        objValuesElement.Add(objEmptyValue)
                    End If
                Next

            Next

            Return objHoriz
        Catch ex As Exception
            ' Any failure here shows the exception text in a message box and returns an empty
            ' Horizontal element, so the schedule XML is still produced.
            MessageBox.Show(ex.ToString)
            Return <Horizontal/>
        End Try

    End Function

    ''' <summary>
    ''' This callback can be passed as an argument to List(Of T).Sort. (In .NET 3+ use extension method(?): MyEntityList.Sort(Function(x, y) Schedule.CompareEntitiesBySuffix(x, y))
    ''' </summary>
    ''' <param name="x">Supplied by the list's sort routine.</param>
    ''' <param name="y">Supplied by the list's sort routine.</param>
    ''' <returns> 0 if both entities have equal suffixes
    '''          -1 if x.DisplaySuffix is null/blank and y does not
    '''           1 if y.DisplaySuffix is null/blank and x does not
    '''           x.DisplaySuffix.CompareTo(y.DisplaySuffix) otherwise.
    ''' </returns>
    ''' <remarks></remarks>
    Private Shared Function CompareEntitiesBySuffix(ByVal x As [Entity], ByVal y As [Entity]) As Integer
        ' A Nothing entity and a Nothing suffix both count as missing and sort first, while an
        ' empty suffix is compared as text. ToLower uses the current culture, so ordering is
        ' case-insensitive under that culture.
        If Not (x IsNot Nothing AndAlso x.DisplaySuffix IsNot Nothing) Then
            If Not (y IsNot Nothing AndAlso y.DisplaySuffix IsNot Nothing) Then Return 0
            Return -1
        End If
        If Not (y IsNot Nothing AndAlso y.DisplaySuffix IsNot Nothing) Then Return 1
        Return x.DisplaySuffix.ToLower.CompareTo(y.DisplaySuffix.ToLower)
    End Function


#End Region


    ''' <summary>
    ''' This code is blocking when executed from a GUI thread so it 
    ''' should only be run in a worker thread.
    ''' </summary>
    ''' <param name="objSchedule"></param>
    ''' <param name="lstEntities"></param>
    ''' <remarks></remarks>
    Public Shared Sub CheckoutSchedule(ByRef objSchedule As Schedule, ByRef lstEntities As List(Of [Entity]))

        'create check out items
        Dim intScheduleId = objSchedule.ScheduleID


        Dim correspondingEntCheckOut As QUAVOVEXMultiplayerManager.ICheckoutItem
        Dim schedCheckOut As QUAVOVEXMultiplayerManager.ICheckoutItem
        Dim entCheckoutItems As New List(Of QUAVOVEXMultiplayerManager.ICheckoutItem)

        For Each ent In lstEntities
            entCheckoutItems.Add(objSchedule.ParentSpec.MultiplayerManager.CreateCheckoutItem(ent.EntityID, ent.Notation))
        Next

        'we add the sched after the entites
        entCheckoutItems.Add(objSchedule.ParentSpec.MultiplayerManager.CreateCheckoutItem(intScheduleId, objSchedule.CAWSNotation))

        ' The schedule item is sent after all entity items in one DoCheckout call.
        Dim allCheckOutItems = objSchedule.ParentSpec.MultiplayerManager.DoCheckout(entCheckoutItems).ToList

        For Each e In lstEntities
            ' First throws if the manager returns no item for an ID, so every item sent must
            ' come back.
            correspondingEntCheckOut = (From chk In allCheckOutItems Where chk.ID = e.EntityID).First
            e.CheckedOutTime = correspondingEntCheckOut.LastModified
            e.CheckedOutUserId = correspondingEntCheckOut.User
            e.CheckedOutMachine = correspondingEntCheckOut.MachineName
            e.CheckedOutLockCount = correspondingEntCheckOut.LockCount
        Next

        'get check out info for ent and sched
        schedCheckOut = (From chk In allCheckOutItems Where chk.ID = intScheduleId).First
        objSchedule.CheckedOutTime = schedCheckOut.LastModified
        objSchedule.CheckedOutMachine = schedCheckOut.MachineName
        objSchedule.CheckedOutUserId = schedCheckOut.User

    End Sub


    Public Sub Checkin()
        Try
            Dim loggedInUser As String = UserUtility.LoggedInUserID

            ' With no logged-in user, nothing is checked in and no field changes.
            If Not String.IsNullOrEmpty(loggedInUser) Then
                'get the schedule links
                Dim lstEntity As New List(Of [Entity])
                ' Entities of excluded links are included, because GetScheduleLinks does not
                ' filter on exclusion.
                For Each sli As ScheduleLinkInfo In Me.GetScheduleLinks
                    lstEntity.Add(sli.EntityLink)
                Next

                Dim correspondingEntCheckOut As QUAVOVEXMultiplayerManager.ICheckoutItem
                Dim schedCheckOut As QUAVOVEXMultiplayerManager.ICheckoutItem
                Dim entCheckoutItems As New List(Of QUAVOVEXMultiplayerManager.ICheckoutItem)

                For Each ent In lstEntity
                    entCheckoutItems.Add(Me.ParentSpec.MultiplayerManager.CreateCheckoutItem(ent.EntityID, ent.Notation))
                Next
                'we add the sched after the entites
                entCheckoutItems.Add(Me.ParentSpec.MultiplayerManager.CreateCheckoutItem(Me.ScheduleID, Me.CAWSNotation))


                Dim allCheckInItems = Me.ParentSpec.MultiplayerManager.DoCheckin(entCheckoutItems, False).ToList
                Dim cc As Integer = 0
                For Each e As [Entity] In lstEntity.ToArray
                    correspondingEntCheckOut = (From chk In allCheckInItems Where chk.ID = e.EntityID).First
                    ' cc indexes lstEntity in step with the loop over its own array copy, so e
                    ' and lstEntity.Item(cc) are the same entity.
                    lstEntity.Item(cc).CheckedOutTime = correspondingEntCheckOut.LastModified
                    lstEntity.Item(cc).CheckedOutUserId = correspondingEntCheckOut.User
                    lstEntity.Item(cc).CheckedOutMachine = correspondingEntCheckOut.MachineName
                    lstEntity.Item(cc).CheckedOutLockCount = correspondingEntCheckOut.LockCount
                    cc += 1
                Next

                'get check out info for ent and sched
                schedCheckOut = (From chk In allCheckInItems Where chk.ID = Me.ScheduleID).First
                ' These setters raise no property change, so the returned checkout details are
                ' stored silently.
                Me.CheckedOutTime = schedCheckOut.LastModified
                Me.CheckedOutMachine = schedCheckOut.MachineName
                Me.CheckedOutUserId = schedCheckOut.User
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Get all the schedule links that are for this schedule and ordered by linkSortOrder (= entity sort order)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetScheduleLinks() As ScheduleLinkInfo()
        ' Links whose entity is missing from the cache are dropped, while excluded links are
        ' kept. Every call reads the cache again.
        Return ParentSpec.CacheAccessor.Read(Of ScheduleLinkInfo)() _
           .Where(Function(s) s.EntityLink IsNot Nothing AndAlso
                      s.ScheduleID = Me.ScheduleID) _
           .OrderBy(Function(s) s.EntityLink.SortOrder) _
           .ToArray()
    End Function

    ''' <summary>
    ''' Get the entities associated with the schedule
    ''' We use this function for live schedules
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetScheduleEntities() As [Entity]()

        ' This matches on CAWS notation, not on links, so it can return entities that have no
        ' link yet; SyncScheduleLinks compares the two sets.
        Dim entities = ParentSpec.CacheAccessor.Read(Of [Entity])() _
           .Where(Function(ents) ents.CAWSNotation = Me.CAWSNotation) _
           .ToArray()

        Return entities
    End Function
    Public Function ContainsEntity(ByVal objGuid As Guid) As Boolean
        For Each sl In Me.GetScheduleLinks
            ' Excluded links do not count as containing the entity.
            If sl.EntityID.Equals(objGuid) AndAlso Not sl.IsExcluded Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function ContainsEntity(ByVal objEnt As [Entity]) As Boolean
        Dim entId = objEnt.EntityID
        For Each sl In Me.GetScheduleLinks
            If sl.EntityID.Equals(entId) AndAlso Not sl.IsExcluded Then
                Return True
            End If
        Next
        Return False
    End Function


    Public Overrides Sub Update(Optional objEditorIDs As System.Collections.Generic.List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        MyBase.Update(objEditorIDs, saveQueueItemType)
        ' The base update runs first, then the schedule notification.
        Me.RaiseUpdateNotification()
    End Sub

    Public Overrides Sub RaiseUpdateNotification()
        MyBase.RaiseUpdateNotification()
        'Also fire private notifications
        Dim hshTable As New Hashtable
        hshTable.Add("Specification", Me.ParentSpec)
        ' The private notification carries the owning specification under the "Specification"
        ' key.
        NotificationCentre.DefaultCentre.PostNotification("ScheduleDataMapper.Update", Me, hshTable)
    End Sub

    Public Overrides Sub RaiseAddNotification()
        MyBase.RaiseAddNotification()
        'Also fire private notifications
        Dim hshTable As New Hashtable
        hshTable.Add("Specification", Me.ParentSpec)
        NotificationCentre.DefaultCentre.PostNotification("ScheduleDataMapper.Add", Me, hshTable)
    End Sub

    Public Overrides Sub RaiseDeleteNotification()
        MyBase.RaiseDeleteNotification()
        'Also fire private notifications
        Dim hshTable As New Hashtable
        hshTable.Add("Specification", Me.ParentSpec)
        NotificationCentre.DefaultCentre.PostNotification("ScheduleDataMapper.Remove", Me, hshTable)
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' Objects of another runtime type, subclasses included, fall back to base equality.
        ' Only objects of exactly the same type compare by ScheduleID.
        If obj.GetType IsNot Me.GetType Then
            Return MyBase.Equals(obj)
        End If

        Dim objSchedule = CType(obj, Schedule)

        Return Object.Equals(Me.ScheduleID, objSchedule.ScheduleID)

    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The hash follows ScheduleID, so changing the ID while the schedule sits in a hashed
        ' collection loses it there.
        Return Me.ScheduleID.GetHashCode
    End Function

    ''' <summary>
    ''' The int key that this object should be cached under in a hashtable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' The type name keeps this key apart from other types with the same Guid.
            ' String.GetHashCode is not guaranteed stable across processes or framework
            ' versions and can collide, so the key holds only within the running process.
            Dim strId As String = Me.GetType.Name & "|" & Me.ScheduleID.ToString
            Return strId.GetHashCode
        End Get
    End Property

    ''' <summary>
    ''' This looks into the validate actions if they pertain  to the given schedule,
    ''' and only returns an answer if there is no validate message or if none of the available messages
    ''' has a response. (That is, if Response <> 1, in which case Response stays 1 forever).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasOutstandingValidateActions() As Boolean

        Try

            'get all schedule links

            Dim slEntIds As New List(Of Guid)
            For Each sl As ScheduleLinkInfo In Me.GetScheduleLinks
                slEntIds.Add(sl.EntityID)
            Next

            ' An action counts when its item or parent entity is linked (excluded links
            ' included), its status is 0 and it is not parked. A missing ParentEntityID
            ' becomes Guid.Empty, and a Nothing condition counts as not outstanding.
            Return ParentSpec.CacheAccessor.Read(Of ValidateAction)() _
                                                    .Where(Function(s) ((slEntIds.Contains(s.ItemID) Or slEntIds.Contains(s.ParentEntityID.GetValueOrDefault)) AndAlso s.ActionStatus = ValidateAction.ValidateActionStatus.Pending AndAlso Not s.IsParked).GetValueOrDefault).Any

        Catch ex As Exception
            Throw
        End Try

    End Function

End Class
