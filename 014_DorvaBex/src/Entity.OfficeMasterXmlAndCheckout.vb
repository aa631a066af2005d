' Turns an entity into an OfficeMaster XML element and keeps its checkout fields in step with the
' specification's MultiplayerManager. GetOfficeMasterXML gathers keywords, the service levels of
' linked source documents and OFFICE_MASTER_TAG reports. It then writes the entity's own
' properties and appends the keyword bodies last. The checkout, check-in and refresh methods build
' checkout items from each entity's EntityID and Notation, pass them to the manager, and copy the
' returned time, user, machine and lock count onto the CheckedOut properties. GetBinaryFlags
' reports whether any flag pair from that manager names one of the given editors.
Imports System.Data.SQLite
Imports QUAVOVEXSpecificationUtil
Imports QUAVOVEXMultiplayerManager

Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable
    Implements IHasUserGuidance

    ''' <summary>
    ''' Builds an "Ent" element. PInf holds the type and classification, flat property elements
    ''' follow, then OMTags, the prelim-only fields, and finally the universal and non-universal
    ''' keyword blocks.
    ''' </summary>
    Public Function GetOfficeMasterXML() As XElement
        Dim OMuv As New XElement("EBdyU")
        Dim OMv As New XElement("EBdy")
        ' Keywords marked for temporary validation that are not excluded are filtered out here.
        ' The rest are split so that Universal keywords go to EBdyU and all other types go to
        ' EBdy.
        For Each k As Keyword In GetAllKeywords().Where(Function(kw) Not (kw.IsTemporaryValidate IsNot Nothing AndAlso kw.IsTemporaryValidate AndAlso kw.IsExcluded = False)).ToList()
            If k.IsTemporaryValidate.HasValue AndAlso k.IsTemporaryValidate.Value AndAlso k.IsExcluded = False Then
            ElseIf k.KeywordType = Keyword.KeywordTypes.Universal Then
                OMuv.Add(k.GetOfficeMasterXML())
            Else
                OMv.Add(k.GetOfficeMasterXML())
            End If
        Next

        Dim ents As String, oldServiceLevel As Integer = 0

        ' Only SystemOutline entities are labelled SYSTEM in the Tpe element; every other entity
        ' type is written as CLAUSE.
        If Type = enumEntityType.SystemOutline Then
            ents = "SYSTEM"
        Else
            ents = "CLAUSE"
        End If

        ' ORs together the service levels of all linked source documents, so the result is a bit
        ' mask. For example, links with levels 1 and 4 give 5. Links without a SourceDocumentLink
        ' add nothing, and an entity with no links writes 0.
        For Each link As SourceDocumentEntityLinkInfo In GetSourceDocumentLinks()
            If link.SourceDocumentLink IsNot Nothing Then
                oldServiceLevel = oldServiceLevel Or link.SourceDocumentLink.ServiceLevel
            End If
        Next

        Dim newOMTags As New XElement("OMTags")
        ' Each OFFICE_MASTER_TAG report becomes one OMTag whose text is the report name. With no
        ' such reports, an empty OMTags element is still written.
        For Each rpt As Report In GetReports()
            If rpt.ReportEnum = Report.enumReportTypes.OFFICE_MASTER_TAG Then
                Dim OMTag As New XElement("OMTag")
                OMTag.Add(rpt.ReportName)
                newOMTags.Add(OMTag)
            End If
        Next

        Dim TempOM As New XElement("Ent")
        Dim PInf As New XElement("PInf")
        Dim ele As New XElement("Tpe")
        ele.Add(ents)
        PInf.Add(ele)

        ele = New XElement("ClsG")
        ' The entity's default indexer supplies the value at each classification level: group,
        ' subgroup, worksection and then clause number.
        ele.Add(Me(ClassificationItem.enumCawsLevel.Group))
        PInf.Add(ele)


        ele = New XElement("ClsSG")
        ele.Add(Me(ClassificationItem.enumCawsLevel.SubGroup))
        PInf.Add(ele)

        ele = New XElement("ClsWS")
        ele.Add(Me(ClassificationItem.enumCawsLevel.Worksection))
        PInf.Add(ele)

        ele = New XElement("ClsNum")
        ele.Add(Me(ClassificationItem.enumCawsLevel.Clause))
        PInf.Add(ele)

        ' ClsSuf is always written with no content.
        ele = New XElement("ClsSuf")
        PInf.Add(ele)

        ele = New XElement("Ttl")
        ele.Add(Title)
        PInf.Add(ele)
        TempOM.Add(PInf)

        ele = New XElement("Not")
        ele.Add(Notation)
        TempOM.Add(ele)

        ele = New XElement("CawsNot")
        ele.Add(CAWSNotation)
        TempOM.Add(ele)

        ele = New XElement("GncID")
        ele.Add(GuidanceID)
        TempOM.Add(ele)

        ele = New XElement("ID")
        ele.Add(EntityID)
        TempOM.Add(ele)

        ele = New XElement("PrimaryClassificationItemID")
        ele.Add(PrimaryClassificationItem.ClassificationItemID)
        TempOM.Add(ele)

        ele = New XElement("serviceLevel")
        ele.Add(oldServiceLevel)
        TempOM.Add(ele)

        ele = New XElement("type")
        ele.Add(Convert.ToInt32(Type))
        TempOM.Add(ele)
        ele = New XElement("isClassificationVisible")
        ' A null IsClassificationVisible is written as true.
        ele.Add(If(IsClassificationVisible.HasValue, IsClassificationVisible.Value, True))
        TempOM.Add(ele)
        ele = New XElement("quavovexPlusID")
        ele.Add(QUAVOVEXPlusID)
        TempOM.Add(ele)
        ele = New XElement("title")
        ele.Add(Title)
        TempOM.Add(ele)
        ele = New XElement("bodyXML")
        ele.Add(BodyXml)
        TempOM.Add(ele)

        ele = New XElement("identifierTextValue")
        ele.Add(IdentifierTextValue)
        TempOM.Add(ele)

        ele = New XElement("ifcEntityID")
        ele.Add(IfcEntityID)
        TempOM.Add(ele)

        ele = New XElement("ifcGUID")
        ele.Add(IfcGUID)
        TempOM.Add(ele)

        ele = New XElement("ifcIdentifierName")
        ele.Add(IfcIdentifierName)
        TempOM.Add(ele)

        ele = New XElement("ifcIdentifierValue")
        ele.Add(IfcIdentifierValue)
        TempOM.Add(ele)

        ele = New XElement("isPersisted")
        ele.Add(IsPersisted)
        TempOM.Add(ele)

        ele = New XElement("guidanceID")
        ele.Add(GuidanceID)
        TempOM.Add(ele)

        ele = New XElement("costGuidanceID")
        ele.Add(CostGuidanceID)
        TempOM.Add(ele)

        ele = New XElement("lastModifiedQUAVOVEXAuthorID")
        ele.Add(LastModifiedQUAVOVEXAuthorID)
        TempOM.Add(ele)

        ele = New XElement("lastModifiedQUAVOVEXEditorID")
        ele.Add(LastModifiedQUAVOVEXEditorID)
        TempOM.Add(ele)

        ele = New XElement("lastModifiedDate")
        ' A missing LastModifiedDate is written as Date.MinValue rather than left empty, unlike
        ' the other optional dates below.
        ele.Add(If(LastModifiedDate, Date.MinValue))
        TempOM.Add(ele)

        ele = New XElement("createdUserID")
        ele.Add(CreatedUserID)
        TempOM.Add(ele)

        ele = New XElement("lastModifiedUserID")
        ele.Add(LastModifiedUserID)
        TempOM.Add(ele)

        ele = New XElement("bodyLastModifiedDate")
        ' For nullable values like this, the If fallback writes an empty string, so the element is
        ' present but has no text.
        ele.Add(If(BodyLastModifiedDate, ""))
        TempOM.Add(ele)

        ele = New XElement("createdDate")
        ' The null-conditional ToString yields Nothing when CreatedDate has no value. XElement.Add
        ' ignores Nothing, so the element ends up empty.
        ele.Add(CreatedDate?.ToString())
        TempOM.Add(ele)

        ele = New XElement("checkedOutUserId")
        ele.Add(CheckedOutUserId)
        TempOM.Add(ele)

        ele = New XElement("checkedOutTime")
        ' "G" is the general date/time pattern, formatted with the current culture, so this text
        ' depends on the machine's culture settings.
        ele.Add(If(CheckedOutTime.HasValue, CheckedOutTime.Value.ToString("G"), ""))
        TempOM.Add(ele)

        ele = New XElement("checkedOutMachine")
        ele.Add(CheckedOutMachine)
        TempOM.Add(ele)

        ele = New XElement("checkedOutLockCount")
        ele.Add(CheckedOutLockCount)
        TempOM.Add(ele)

        ele = New XElement("quavovexPublicationLabel")
        ele.Add(QUAVOVEXPublicationLabel)
        TempOM.Add(ele)

        ele = New XElement("previousClauseID")
        ele.Add(If(PreviousClauseID, ""))
        TempOM.Add(ele)

        ele = New XElement("linkedClauseID")
        ele.Add(If(LinkedClauseID, ""))
        TempOM.Add(ele)

        ele = New XElement("annotationText")
        ele.Add(AnnotationText)
        TempOM.Add(ele)

        ele = New XElement("sortOrder")
        ' When SortOrder is Nothing, the Add receives Nothing and the element is left empty.
        ele.Add(If(SortOrder, Nothing))
        TempOM.Add(ele)

        ele = New XElement("status")
        ele.Add(Convert.ToInt32(Status))
        TempOM.Add(ele)

        ele = New XElement("hasComments")
        ' hasComments is true as soon as the entity has any user guidance items.
        ele.Add(GetUserGuidance.Count > 0)
        TempOM.Add(ele)
        ele = New XElement("type")
        ele.Add(Convert.ToInt32(Type))
        TempOM.Add(ele)

        ele = New XElement("isExcluded")
        ele.Add(IsExcluded)
        TempOM.Add(ele)

        ele = New XElement("isParked")
        ele.Add(IsParked)
        TempOM.Add(ele)
        ele = New XElement("isVisible")
        ele.Add(IsVisible)
        TempOM.Add(ele)

        ele = New XElement("isHeading")
        ele.Add(If(IsHeading, Nothing))
        TempOM.Add(ele)

        ele = New XElement("isUserClause")
        ele.Add(If(IsUserClause, Nothing))
        TempOM.Add(ele)

        ele = New XElement("SourceID")
        ele.Add(If(SourceEntityID, ""))
        TempOM.Add(ele)

        ele = New XElement("OfficeMasterID")
        ele.Add(If(OfficeMasterID, ""))
        TempOM.Add(ele)

        ele = New XElement("LastQUAVOVEXValidatedDate")
        ele.Add(If(LastQUAVOVEXValidatedDate, ""))
        TempOM.Add(ele)
        ele = New XElement("LastOMValidatedDate")
        ele.Add(If(LastOMValidatedDate, ""))
        TempOM.Add(ele)
        ele = New XElement("createdDateQUAVOVEX")
        ele.Add(CreatedDateQUAVOVEX?.ToString())
        TempOM.Add(ele)

        TempOM.Add(newOMTags)
        ' The XComment nodes only mark sections in the output and carry no data.
        TempOM.Add(New XComment(" Prelims "))
        ' The prelim elements exist only for PreliminaryEntity instances. For any other entity the
        ' If yields Nothing, which Add ignores, so no element is written.
        TempOM.Add(If(TypeOf Me Is PreliminaryEntity, New XElement("prelimCawsNot", PrelimNotation), Nothing))
        TempOM.Add(If(TypeOf Me Is PreliminaryEntity, New XElement("prelimCawsNum", PrelimNum), Nothing))
        TempOM.Add(If(TypeOf Me Is PreliminaryEntity, New XElement("alternativeNum", GetAlternativeNumber()), Nothing))
        TempOM.Add(New XComment(" Entity body "))
        ' The universal keyword block is appended before the non-universal block, so readers of
        ' this XML see them in that order.
        TempOM.Add(OMuv)
        TempOM.Add(OMv)
        Return TempOM
    End Function

#Region "Methods"


    ''' <summary>
    ''' The result is a boxed Boolean. It is true when any flag pair has an Item2 found in
    ''' editorIDs, and false when there are no flags or no matches.
    ''' </summary>
    Public Function GetBinaryFlags(ByVal editorIDs As List(Of Guid),
                                   Optional ByVal existingFlags As List(Of Tuple(Of Guid, Guid)) = Nothing) As Object
        'If preexisting flags are not passed in, we have to get them from the Multiplayer layer
        Dim lstFlags As List(Of Tuple(Of Guid, Guid))
        If existingFlags IsNot Nothing Then
            lstFlags = existingFlags
        Else
            ' Without supplied flags, the child entities from GetChildEntities(True) are gathered
            ' by ID and passed to ConfirmActionItems to fetch the flag pairs.
            Dim guids As List(Of Guid) = GetChildEntities(True).Select(Of Guid)(Function(ent) ent.EntityID).ToList()
            lstFlags = ParentSpec.MultiplayerManager.ConfirmActionItems(guids)
        End If

        ' A null editorIDs list is replaced by every editor ID in the save list, so a caller can
        ' pass Nothing to test against all editors.
        If editorIDs Is Nothing Then editorIDs = ParentSpec.SaveListManager.GetAllEditorIdsFromSaveList()

        Return lstFlags.Where(Function(t As Tuple(Of Guid, Guid)) editorIDs.Contains(t.Item2)).Any()
    End Function

    ''' <summary>
    ''' Asks the manager about this entity's checkout and mirrors the answer onto the four
    ''' CheckedOut properties. It returns True when an item comes back; otherwise it clears those
    ''' properties and returns False.
    ''' </summary>
    Public Function UpdateCheckedOutInformation() As Boolean
        Dim item As ICheckoutItem = ParentSpec.MultiplayerManager.GetCheckoutInformation(ParentSpec.MultiplayerManager.CreateCheckoutItem(EntityID, Notation))
        If item IsNot Nothing Then
            CheckedOutTime = item.LastModified
            CheckedOutUserId = item.User
            CheckedOutMachine = item.MachineName
            CheckedOutLockCount = item.LockCount
            Return True
        Else
            CheckedOutTime = Nothing
            CheckedOutUserId = Nothing
            CheckedOutMachine = Nothing
            CheckedOutLockCount = Nothing
            Return False
        End If
    End Function

#End Region

#Region "Shared functions"

    ''' <summary>
    ''' Checks out the eligible entities and writes the returned checkout data onto the matching
    ''' entries of lstEntities. Nothing happens for an empty list or when no user is logged in.
    ''' </summary>
    Public Shared Sub CheckoutEntities(ByRef lstEntities As List(Of Entity), ByVal specification As Specification)
        Try

            If lstEntities.Count = 0 Then Exit Sub

            Dim loggedInUser As String = UserUtility.LoggedInUserID
            If String.IsNullOrEmpty(loggedInUser) = False Then
                Dim loggedInServiceLevel = UserUtility.LoggedInServiceLevel

                Dim checkoutItems As New List(Of ICheckoutItem)
                Dim multiPlayerManager = specification.MultiplayerManager
                For Each objEntity As Entity In lstEntities
                    ' An entity qualifies if its total service level shares at least one bit with
                    ' the user's level, or if its GuidanceID ends in "_usr" in any case. For
                    ' example, entity 6 and user 2 give 6 And 2 = 2, so it qualifies. Entity 4 and
                    ' user 2 give 0, so it does not.
                    If (objEntity.GetTotalServiceLevel() And loggedInServiceLevel) > 0 OrElse objEntity.GuidanceID.ToLower.EndsWith("_usr") Then
                        checkoutItems.Add(multiPlayerManager.CreateCheckoutItem(objEntity.EntityID, objEntity.Notation))
                    End If
                Next

                ' Returning here means DoCheckout is never called with an empty list.
                If (checkoutItems.Count < 1) Then Exit Sub

                checkoutItems = multiPlayerManager.DoCheckout(checkoutItems).ToList()

                Dim i As Integer = 0
                For Each objEntity As Entity In lstEntities
                    ' Returned items are matched back by ObjectID = EntityID, using the first
                    ' match. Entities the manager did not return, including ineligible ones, keep
                    ' their previous checkout values.
                    Dim foundItem = checkoutItems.Where(Function(item) item.ObjectID = objEntity.EntityID).FirstOrDefault()
                    If foundItem IsNot Nothing Then
                        ' i follows the loop position, so Item(i) is the same entity as
                        ' objEntity.
                        lstEntities.Item(i).CheckedOutTime = foundItem.LastModified
                        lstEntities.Item(i).CheckedOutUserId = foundItem.User
                        lstEntities.Item(i).CheckedOutMachine = foundItem.MachineName
                        lstEntities.Item(i).CheckedOutLockCount = foundItem.LockCount
                    End If
                    i = i + 1
                Next

            End If

        Catch ex As Exception
            ' Throw rethrows the same exception with its stack intact, so callers see the original
            ' failure.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike checkout, check-in sends every entity in the list with no service-level filter, as
    ''' long as a user is logged in.
    ''' </summary>
    Public Shared Sub CheckinEntities(ByRef lstEntities As List(Of Entity), ByVal specification As Specification)
        Try

            If lstEntities.Count = 0 Then Exit Sub

            Dim loggedInUser As String = UserUtility.LoggedInUserID
            If String.IsNullOrEmpty(loggedInUser) = False Then
                Dim loggedInServiceLevel = UserUtility.LoggedInServiceLevel

                Dim checkoutItems As New List(Of ICheckoutItem)
                Dim multiPlayerManager = specification.MultiplayerManager
                For Each objEntity As Entity In lstEntities
                    checkoutItems.Add(multiPlayerManager.CreateCheckoutItem(objEntity.EntityID, objEntity.Notation))
                Next

                If (checkoutItems.Count < 1) Then Exit Sub

                ' Items the manager returns from check-in update the matching entities exactly as
                ' in CheckoutEntities. Entities that are not returned keep their existing checkout
                ' values.
                checkoutItems = multiPlayerManager.DoCheckin(checkoutItems, False).ToList()

                Dim i As Integer = 0
                For Each objEntity As Entity In lstEntities
                    Dim foundItem = checkoutItems.Where(Function(item) item.ObjectID = objEntity.EntityID).FirstOrDefault()
                    If foundItem IsNot Nothing Then
                        lstEntities.Item(i).CheckedOutTime = foundItem.LastModified
                        lstEntities.Item(i).CheckedOutUserId = foundItem.User
                        lstEntities.Item(i).CheckedOutMachine = foundItem.MachineName
                        lstEntities.Item(i).CheckedOutLockCount = foundItem.LockCount
                    End If
                    i = i + 1
                Next

            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

End Class
