' Serialises a system entity, together with the child entities that make up the system, into an
' XDocument rooted at a QUAVOVEXPage element. GetSystemXML gathers the children by spidering from
' this entity, unless the spec is an office master editor; in that case
' GetSystemXMLWithoutSpidering reads them from cached parent-system links and posts load-progress
' notifications. Both paths write the same page info and seven typed "Ents" groups, which
' GetEntitiesXMLInGroup fills. When IncludeValidateInfo is set, outstanding validate actions are
' filtered through FilterValidateFlagsForRestructureInfo and appended to the finished document.
Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable, IHasUserGuidance

#Region "System XML"
    ''' <summary>
    ''' bIsRevision chooses GetXMLForRevision over GetXML for this entity and every child.
    ''' bSkipParentEntities is only forwarded to the non-spidering path.
    ''' </summary>
    Private Function GetSystemXML(bIsRevision As Boolean, Optional ByVal bSkipParentEntities As Boolean = False) As XDocument

        ' In the office master editor, children come from cached system links rather than
        ' from spidering.
        If ParentSpec.IsOfficeMasterEditor = True Then Return GetSystemXMLWithoutSpidering(bIsRevision, bSkipParentEntities)

        'We need to spider the entity's children, and remove any composites
        Dim dctEntitiesByID As New Dictionary(Of Guid, Entity)
        Dim lstEntitiesInSystem As New List(Of Entity)
        ' SpiderEntity fills lstEntitiesInSystem starting from this entity; the remaining
        ' arguments are passed exactly as SpiderEntity expects them.
        SpiderEntity(Me, lstEntitiesInSystem, dctEntitiesByID, 0, 0, True)
        ' The list is ordered by Notation before validate actions are gathered.
        ' GetEntitiesXMLInGroup sorts each group again by Notation and then SortOrder, so the XML
        ' order does not depend on this step.
        lstEntitiesInSystem = lstEntitiesInSystem.OrderBy(Function(ent) ent.Notation).ToList

        'We need to get the validate flags affecting this item
        '(Copy the spidered list into a new list of entities that do not involve new parents/children)
        Dim lstRelevantValidateActions As New List(Of ValidateAction)
        If IncludeValidateInfo Then
            ' ToList copies the list, so adding this entity below leaves lstEntitiesInSystem,
            ' which is used for the XML groups, unchanged.
            Dim lstSameParents As List(Of Entity) = lstEntitiesInSystem.ToList
            ' Always false here, because the method returns at the top when this is True.
            If ParentSpec.IsOfficeMasterEditor Then

                'Add in the entity itself only if it wasn't in the child list to begin with
                Dim bAddSysLevel As Boolean = True
                ' The loop does not exit early; after it finishes, bAddSysLevel is False if any
                ' spidered entity has this entity's ID.
                For Each ent As Entity In lstEntitiesInSystem
                    If Me.EntityID = ent.EntityID Then bAddSysLevel = False
                Next

                'Add the system level validate actions in for system inclusively
                If bAddSysLevel Then lstSameParents.Add(Me)
            End If

            ' Outstanding actions are fetched for the whole system, and then any action that
            ' targets something a restructure has moved is removed.
            lstRelevantValidateActions = ValidateActionMinimiser.GetOutstandingValidateActionsForEntities(ParentSpec, lstSameParents)
            lstRelevantValidateActions = FilterValidateFlagsForRestructureInfo(lstRelevantValidateActions)
        End If


        'Perform the save
        Dim objXMLEntity As XElement
        ' The main entity's XML is built once here and is placed only in the System outline group
        ' below.
        If bIsRevision Then
            objXMLEntity = GetXMLForRevision()
        Else
            objXMLEntity = Me.GetXML()
        End If

        'Write out system info
        Dim objDoc As XDocument
        ' The declaration gives version 1.0 and utf-8 with no standalone value. The Nothing
        ' content argument adds no node.
        objDoc = New XDocument(New XDeclaration("1.0", "utf-8", Nothing), Nothing)

        With objDoc

            Dim objLSpec = New XElement("QUAVOVEXPage")
            ' An empty xmlns attribute declares no default namespace, so the element names written
            ' below stay unqualified.
            objLSpec.Add(New XAttribute("xmlns", ""))

            'Page info
            Dim objPageInfo As New XElement("PInf")

            'Type and classification
            Dim objSub As XElement
            objSub = New XElement("Tpe")
            objSub.Add("SYSTEM")
            objPageInfo.Add(objSub)
            objSub = New XElement("ClsG")
            ' The default indexer of this entity returns its classification at the given level,
            ' and that value becomes the element's text.
            objSub.Add(Me(ClassificationItem.enumCawsLevel.Group))
            objPageInfo.Add(objSub)
            objSub = New XElement("ClsSG")
            objSub.Add(Me(ClassificationItem.enumCawsLevel.SubGroup))
            objPageInfo.Add(objSub)
            objSub = New XElement("ClsWS")
            objSub.Add(Me(ClassificationItem.enumCawsLevel.Worksection))
            objPageInfo.Add(objSub)

            'Title
            objSub = New XElement("Ttl")
            objSub.Add(Me.Title)
            objPageInfo.Add(objSub)

            ' Checkout Info
            objSub = New XElement("checkedOutUserId")
            objSub.Add(Me.CheckedOutUserId)
            objPageInfo.Add(objSub)

            objSub = New XElement("checkedOutTime")
            ' "G" is the culture-sensitive general date/time format, so the text depends on the
            ' current culture. Without a checkout time the element is left empty rather than left
            ' out.
            objSub.Add(If(Me.CheckedOutTime.HasValue, Me.CheckedOutTime.Value.ToString("G"), ""))
            objPageInfo.Add(objSub)

            objSub = New XElement("checkedOutMachine")
            objSub.Add(Me.CheckedOutMachine)
            objPageInfo.Add(objSub)

            ' Checkout Info
            objSub = New XElement("checkedOutLockCount")
            objSub.Add(Me.CheckedOutLockCount)
            objPageInfo.Add(objSub)

            objLSpec.Add(objPageInfo)

            'Notation
            objSub = New XElement("Not")
            objSub.Add(Notation)
            objLSpec.Add(objSub)

            'CAWSNotation
            objSub = New XElement("CawsNot")
            objSub.Add(CAWSNotation)
            objLSpec.Add(objSub)

            'GuidanceID
            objSub = New XElement("GncID")
            objSub.Add(GuidanceID)
            objLSpec.Add(objSub)

            ' An outer Ents element holds seven inner Ents groups. Their cde codes run from 0 to
            ' 6, each with a ttl caption, and each code is tied to one entity type.
            Dim objSecElements As New XElement("Ents")

            Dim objElemChilds As XElement
            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 0))
            objElemChilds.Add(New XAttribute("ttl", "System outline"))
            ' The outline group holds this entity's XML only when the entity is a SystemOutline.
            ' Adding Nothing to an XElement is ignored, so otherwise the group stays empty.
            objElemChilds.Add(If(Me.Type = enumEntityType.SystemOutline, objXMLEntity, Nothing))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 1))
            objElemChilds.Add(New XAttribute("ttl", "System performance"))
            ' Each group holds only spidered entities of one type. A type with no matching
            ' entities leaves an empty group with its attributes.
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.SystemPerformance, bIsRevision))
            objSecElements.Add(objElemChilds)


            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 2))
            objElemChilds.Add(New XAttribute("ttl", "Products"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.ManufacturerProduct, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 3))
            objElemChilds.Add(New XAttribute("ttl", "Custom made products"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.Fabrication, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 4))
            objElemChilds.Add(New XAttribute("ttl", "Execution"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.Execution, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 5))
            objElemChilds.Add(New XAttribute("ttl", "System completion"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.SystemCompletion, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 6))
            objElemChilds.Add(New XAttribute("ttl", "System facility management"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.FacilitiesManagement, bIsRevision))
            objSecElements.Add(objElemChilds)

            ' A literal XML comment node is placed after the seven groups.
            objSecElements.Add(New XComment("%= objChildEntities.Elements(""Ent"") %>"))
            objLSpec.Add(objSecElements)
            .Add(objLSpec)
        End With


        ' Because And does not short-circuit, both operands are evaluated. That is harmless here,
        ' since the list is always created. Validate XML is added only when at least one action
        ' survived filtering.
        If IncludeValidateInfo And lstRelevantValidateActions.Count > 0 Then
            'Add in flags that may affect us
            ValidateActionMinimiser.AddValidateActionsXMLToSystemOrSection(objDoc, lstRelevantValidateActions, False)
        End If

        Return objDoc
    End Function

    ''' <summary>
    ''' The Param2 of each ERROR_ENTITY_MOVED action is collected, and every action whose ObjectGUID
    ''' is in that set is dropped. Example: A (moved, Param2=X), B (ObjectGUID=X) and C
    ''' (ObjectGUID=Y) give A and C.
    ''' </summary>
    Private Function FilterValidateFlagsForRestructureInfo(lstRawFlags As List(Of ValidateAction)) As List(Of ValidateAction)

        'Restructure reassignments
        Dim lstMovedThingGUIDS As List(Of Guid) = (From va As ValidateAction In lstRawFlags Where va.Reference = ERROR_ENTITY_MOVED).Select(Function(va) va.Param2).ToList
        Dim lstMovedThingVAs As List(Of ValidateAction) = (From va As ValidateAction In lstRawFlags Where lstMovedThingGUIDS.Contains(va.ObjectGUID)).ToList

        ' Except also returns distinct elements, so duplicate actions in the raw list collapse to
        ' one, according to ValidateAction's equality.
        Return lstRawFlags.Except(lstMovedThingVAs).ToList
    End Function

    ''' <summary>
    ''' Children come from EntityParentSystemLinkInfo records in the spec cache whose ParentSystemId
    ''' is this entity's ID, instead of from SpiderEntity.
    ''' </summary>
    Private Function GetSystemXMLWithoutSpidering(bIsRevision As Boolean, Optional ByVal bSkipParentEntities As Boolean = False) As XDocument
        Dim lstEntitiesInSystem As New List(Of Entity)

        ' The progress total reported with each LoadEditorProgress notification; this method posts
        ' steps 2 and 3 of it.
        Dim iTotal As Integer = 4

        'Try and grab the full list of entities in the system which are children
        'This is only a cludge for the office master editor
        If bIsRevision = False Then
            ' Current entities are read by type and ID, in the link SortOrder.
            lstEntitiesInSystem = (From objParentEntitySystemLink In ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)
                                   Where objParentEntitySystemLink.ParentSystemId = Me.EntityID
                                   Order By objParentEntitySystemLink.SortOrder
                                   Select Entity.Readfunc(objParentEntitySystemLink.EntityType,
                                                      ParentSpec,
                                                      objParentEntitySystemLink.EntityId)).ToList

            ' In the non-revision case this entity is placed first in the list. The outline group
            ' takes its XML separately, so this mainly lets a non-outline system appear in its own
            ' typed group and in the validate lookup.
            lstEntitiesInSystem.Insert(0, Me)
        Else
            ' In the revision case each child is read at the VersionId stored on its link, and
            ' this entity is not inserted.
            lstEntitiesInSystem = (From objParentEntitySystemLinkRevision In ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)
                        Where objParentEntitySystemLinkRevision.ParentSystemId = Me.EntityID
                        Order By objParentEntitySystemLinkRevision.SortOrder
                        Select Entity.ReadRevisionfunc(objParentEntitySystemLinkRevision.EntityType,
                                                   ParentSpec,
                                                   objParentEntitySystemLinkRevision.EntityId,
                                                   objParentEntitySystemLinkRevision.VersionId)).ToList
        End If

        ' OrderBy is a stable sort, so entities with equal Notation keep the link SortOrder order
        ' from the query above.
        lstEntitiesInSystem = lstEntitiesInSystem.OrderBy(Function(ent) ent.Notation).ToList

        Dim lstRelevantValidateActions As New List(Of ValidateAction)
        If IncludeValidateInfo Then
            ' In the non-revision case this entity is already at index 0, so it is never added
            ' twice. In the revision case it is added only if no link entry carries its own ID.
            Dim lstSameParents As List(Of Entity) = lstEntitiesInSystem.ToList

            If ParentSpec.IsOfficeMasterEditor Then

                'Add in the entity itself only if it wasn't in the child list to begin with
                Dim bAddSysLevel As Boolean = True
                For Each ent As Entity In lstEntitiesInSystem
                    If Me.EntityID = ent.EntityID Then bAddSysLevel = False
                Next

                'Add the system level validate actions in for system inclusively
                If bAddSysLevel Then lstSameParents.Add(Me)
            End If

            lstRelevantValidateActions = ValidateActionMinimiser.GetOutstandingValidateActionsForEntities(ParentSpec, lstSameParents)
            lstRelevantValidateActions = FilterValidateFlagsForRestructureInfo(lstRelevantValidateActions)

        End If

        Dim objXMLEntity As XElement = Nothing
        If bIsRevision Then
            ' For revisions, a list entry with this entity's ID is preferred, because it was read
            ' at the linked VersionId. If there is no such entry, or if reading throws, this
            ' entity's own GetXMLForRevision is used instead.
            Try
                'Cludge for office master editor system sortorder when sort order is not saved with entity.
                For Each ent In lstEntitiesInSystem
                    If ent.EntityID = Me.EntityID Then
                        objXMLEntity = ent.GetXMLForRevision()
                        Exit For
                    End If
                Next
                If objXMLEntity Is Nothing Then
                    objXMLEntity = Me.GetXMLForRevision()
                End If
            Catch ex As Exception
                objXMLEntity = Me.GetXMLForRevision()
            End Try
        Else
            objXMLEntity = Me.GetXML()
        End If

        ' The notification carries Index and Total keys and no sender object. Here it reports that
        ' the child entities and the main entity XML have been loaded.
        Dim lstPostingDictionary As New Hashtable()
        lstPostingDictionary.Item("Index") = 2
        lstPostingDictionary.Item("Total") = iTotal
        NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.LoadEditorProgress", Nothing, lstPostingDictionary)

        'Write out system info
        Dim objDoc As New XDocument(New XDeclaration("1.0", "utf-8", Nothing), Nothing)

        With objDoc

            Dim objLSpec = New XElement("QUAVOVEXPage")
            objLSpec.Add(New XAttribute("xmlns", ""))

            'Page info
            Dim objPageInfo As New XElement("PInf")

            'Type and classification
            Dim objSub As XElement
            objSub = New XElement("Tpe")
            objSub.Add("SYSTEM")
            objPageInfo.Add(objSub)
            objSub = New XElement("ClsG")
            objSub.Add(Me(ClassificationItem.enumCawsLevel.Group))
            objPageInfo.Add(objSub)
            objSub = New XElement("ClsSG")
            objSub.Add(Me(ClassificationItem.enumCawsLevel.SubGroup))
            objPageInfo.Add(objSub)
            objSub = New XElement("ClsWS")
            objSub.Add(Me(ClassificationItem.enumCawsLevel.Worksection))
            objPageInfo.Add(objSub)

            'Title
            objSub = New XElement("Ttl")
            objSub.Add(Me.Title)
            objPageInfo.Add(objSub)

            ' Checkout Info
            objSub = New XElement("checkedOutUserId")
            objSub.Add(Me.CheckedOutUserId)
            objPageInfo.Add(objSub)

            objSub = New XElement("checkedOutTime")
            objSub.Add(If(Me.CheckedOutTime.HasValue, Me.CheckedOutTime.Value.ToString("G"), ""))
            objPageInfo.Add(objSub)

            objSub = New XElement("checkedOutMachine")
            objSub.Add(Me.CheckedOutMachine)
            objPageInfo.Add(objSub)

            ' Checkout Info
            objSub = New XElement("checkedOutLockCount")
            objSub.Add(Me.CheckedOutLockCount)
            objPageInfo.Add(objSub)

            objLSpec.Add(objPageInfo)

            'Notation
            objSub = New XElement("Not")
            objSub.Add(Me.Notation)
            objLSpec.Add(objSub)

            'CAWSNotation
            objSub = New XElement("CawsNot")
            objSub.Add(Me.CAWSNotation)
            objLSpec.Add(objSub)

            'GuidanceID
            objSub = New XElement("GncID")
            objSub.Add(Me.GuidanceID)
            objLSpec.Add(objSub)

            Dim objSecElements As New XElement("Ents")

            Dim objElemChilds As XElement
            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 0))
            objElemChilds.Add(New XAttribute("ttl", "System outline"))
            ' As in the spidering path, the outline group receives the main entity XML only for
            ' SystemOutline entities.
            objElemChilds.Add(If(Me.Type = enumEntityType.SystemOutline, objXMLEntity, Nothing))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 1))
            objElemChilds.Add(New XAttribute("ttl", "System performance"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.SystemPerformance, bIsRevision))
            objSecElements.Add(objElemChilds)


            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 2))
            objElemChilds.Add(New XAttribute("ttl", "Products"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.ManufacturerProduct, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 3))
            objElemChilds.Add(New XAttribute("ttl", "Custom made products"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.Fabrication, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 4))
            objElemChilds.Add(New XAttribute("ttl", "Execution"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.Execution, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 5))
            objElemChilds.Add(New XAttribute("ttl", "System completion"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.SystemCompletion, bIsRevision))
            objSecElements.Add(objElemChilds)

            objElemChilds = New XElement("Ents")
            objElemChilds.Add(New XAttribute("cde", 6))
            objElemChilds.Add(New XAttribute("ttl", "System facility management"))
            objElemChilds.Add(GetEntitiesXMLInGroup(lstEntitiesInSystem, enumEntityType.FacilitiesManagement, bIsRevision))
            objSecElements.Add(objElemChilds)



            objSecElements.Add(New XComment("%= objChildEntities.Elements(""Ent"") %>"))
            objLSpec.Add(objSecElements)
            .Add(objLSpec)
        End With


        'Generate sort keys for comparison
        With objDoc
            ' Descendants finds Ent elements at any depth, in all seven groups, including the
            ' outline entity's XML. Sort keys are added before the validate-action XML, so any Ent
            ' elements that step adds get no key.
            For Each objEnt As XElement In .Descendants("Ent")
                ' The key is the Not text, then "_", then the sortOrder text. Example: Not "A10"
                ' and sortOrder "3" give "A10_3". If a child element is missing, its Value is
                ' Nothing, which concatenates as an empty string, giving for example "A10_".
                objEnt.Add(New XElement("SortKey", objEnt.<Not>.Value & "_" & objEnt.<sortOrder>.Value))

            Next
        End With

        lstPostingDictionary = New Hashtable()
        lstPostingDictionary.Item("Index") = 3
        lstPostingDictionary.Item("Total") = iTotal
        NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.LoadEditorProgress", Nothing, lstPostingDictionary)

        'Add in flags that may affect us
        If IncludeValidateInfo And lstRelevantValidateActions.Count > 0 Then
            ValidateActionMinimiser.AddValidateActionsXMLToSystemOrSection(objDoc, lstRelevantValidateActions, False)
        End If

        'Return what we found
        Return objDoc
    End Function

    ''' <summary>
    ''' The return value is a deferred sequence of XElement, typed as Object. XElement.Add
    ''' enumerates it, so each child's GetXML runs only when the group element is filled.
    ''' </summary>
    Private Function GetEntitiesXMLInGroup(objEntities As List(Of Entity), enmType As enumEntityType, bIsRevision As Boolean) As Object

        ' The query is deferred and is run twice, once by the loop and once by the ordered query.
        ' It reads the same list both times, so both runs see the same entities.
        Dim queryResults = From objEntity As Entity In objEntities
                   Where objEntity.Type = enmType

        For Each objItem In queryResults
            ' Each child gets this entity's IncludeValidateInfo before its XML is built, so the
            ' children's XML follows the same validate-info choice as the system.
            objItem.IncludeValidateInfo = IncludeValidateInfo
        Next

        ' Within a group, entities are ordered by Notation and then by SortOrder, which breaks
        ' ties between equal notations.
        Return From objEntity As Entity In
                   queryResults.OrderBy(Function(ent) ent.Notation).ThenBy(Function(ent) ent.SortOrder)
                   Select If(bIsRevision, objEntity.GetXMLForRevision(), objEntity.GetXML())
    End Function

#End Region
End Class
