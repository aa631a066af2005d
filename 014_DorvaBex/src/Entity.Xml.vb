' Builds the XML tree for one entity in one of three modes: the plain database form, the Scope
' export (bScopeXML) and the revision form (bRevisionXML). GetXML first gathers the separate
' pieces. These are the links to parent entities (plain mode only), the keyword body elements, the
' first live schedule link, a combined service level and the office master tags. It then places
' them inside an Ent element. Each keyword gets this entity's IncludeValidateInfo flag written
' onto it before it is serialized, so the keyword output depends on that flag being set first. The
' revision branch and the other branch build different sets of child elements from the same
' pieces.
Imports System.Text.RegularExpressions
Imports QUAVOVEXSpecificationUtil
Imports System.Web.HttpUtility
Imports QUAVOVEXSpecCommon

Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable
    Implements IHasUserGuidance

#Region "public methods"

#End Region
#Region "private methods"

    ''' <summary>
    ''' Both flags are expected to be False for the database form. The revision branch is checked
    ''' first at the end, so passing both as True gives revision output with Scope keyword
    ''' filtering.
    ''' </summary>
    Private Function GetXML(bScopeXML As Boolean, bRevisionXML As Boolean) As XElement
        'Arguments:
        'bScopeXML: If True, this is for XML export.
        'bRevisionXML: If True, produce bigger XML that keeps track of old and new text for Keywords that have been modified.

        'Exclude entities (that may not have EBParent in DB) when exporting to Scope.xml.
        'If there is a Lib keyword in this EB, that Lib keyword's Clause Title (the first 50 chars) in this EB is the EBParent for this EB.
        'If there is no Lib keyword in this EB, add a new Clause Title (the first 50 chars) in the Library Clause with the Clause Title as the EBParent for this EB.
        'If no custom keywords, do not include this entity in Scope.xml, even though it may have a parent EB.
        Dim bIncludeParentEntityLinks As Boolean = Not bScopeXML And Not bRevisionXML AndAlso Not TypeOf Me Is SystemEntity AndAlso GetParentKeywordLinks().Count > 0
        ' Parent links are built only in plain mode, only for entities that are not a
        ' SystemEntity, and only when at least one parent keyword link exists. In every other case
        ' this stays Nothing, and the final If(xeParentEntityLinks, Nothing) then adds no PEnts
        ' element.
        Dim xeParentEntityLinks As XElement = Nothing
        If bIncludeParentEntityLinks Then
            ' Acts as a set of parent entity IDs that have already been handled; the values are
            ' never read. A parent entity with several keywords linked to this entity therefore
            ' gives only one RlEnt.
            Dim dictEntities As New Dictionary(Of Guid, Object)
            xeParentEntityLinks = <PEnts/>
            ' A second level of de-duplication, keyed by CAWS notation plus the suffix type
            ' identifier. Two different parent entities that produce the same key keep only the
            ' one that comes first in the sort order.
            Dim dict As New Dictionary(Of String, XElement)
            'NOTE: We can change the re-layout for Entity in Relationship table later on based on QA inputs.
            'For now, just make it work.

            'Decide which entities go in the relationship table.
            For Each parentKeywordLink As KeywordLinkInfo In (From x In GetParentKeywordLinks()
                                                              Order By x.ParentKeyword.ParentEntity.Notation, x.ParentKeyword.ParentEntity.ClauseTitleFull, x.Excluded)
                ' Links are sorted by parent Notation, then full clause title, then Excluded
                ' (False before True). For a parent with one excluded link and one included link,
                ' the included link is met first, so its isExcluded value (False) is the one
                ' written.
                Dim parentEntity As Entity = parentKeywordLink.ParentKeyword.ParentEntity
                ' Parents that are themselves excluded are skipped before they are recorded. They
                ' never reach either dictionary.
                If parentEntity.Excluded Then Continue For

                If Not dictEntities.ContainsKey(parentEntity.EntityID) Then
                    Dim parentNotation As String = parentEntity.Notation
                    Dim title As String = parentEntity.ClauseTitleFull
                    ' Each RlEnt holds both the parent's and this child entity's identifiers,
                    ' together with the persistence state and parent keyword ID of the specific
                    ' link that won the sort order.
                    Dim xe As XElement = <RlEnt id=<%= parentEntity.EntityID %>><Txt><%= title %></Txt>
                                             <isExcluded><%= parentKeywordLink.Excluded %></isExcluded>
                                             <parentEntityID><%= parentEntity.EntityID %></parentEntityID>
                                             <!-- Do we need these??? -->
                                             <childEntityID><%= EntityID %></childEntityID>
                                             <childEntityCAWS><%= CAWSNotation %></childEntityCAWS>
                                             <childEntityNotation><%= Notation %></childEntityNotation>
                                             <childEntityTitle><%= Me.Title %></childEntityTitle>
                                             <isPersisted><%= parentKeywordLink.IsPersisted %></isPersisted>
                                             <!--<isExcluded><%= objParentEntityLink.Excluded %></isExcluded>-->
                                             <parentEntityCAWS><%= parentEntity.CAWSNotation %></parentEntityCAWS>
                                             <parentEntityNotation><%= parentEntity.Notation %></parentEntityNotation>
                                             <parentEntityTitle><%= parentEntity.Title %></parentEntityTitle>
                                             <parentKeywordID><%= parentKeywordLink.ParentKeywordID %></parentKeywordID>
                                         </RlEnt>
                    ' The key is plain string concatenation, so the pair (CAWSNotation, suffix) is
                    ' not separated by a delimiter.
                    Dim key As String = parentEntity.CAWSNotation & parentEntity.TypeIdentifierFromSuffix
                    If Not dict.ContainsKey(key) Then dict.Add(key, xe)
                    ' The ID is recorded even when the key was already taken. That parent is then
                    ' not reconsidered by its later links.
                    dictEntities.Add(parentEntity.EntityID, Nothing)
                End If
            Next

            ' Only the elements that survived de-duplication by key are added under PEnts.
            For Each xeRelatedEntity As XElement In dict.Values
                xeParentEntityLinks.Add(xeRelatedEntity)
            Next
        End If

        Dim xeBodyUniversal As New XElement("EBdyU")
        Dim xeBody As New XElement("EBdy")
        ' keywordsAll, after the optional Scope filter, is passed whole to each keyword's
        ' serializer as context. This includes keywords that are later left out of
        ' keywordsToOutput by KeywordData.ShouldMerge, so merged keywords stay visible to the
        ' serializers without getting elements of their own.
        Dim keywordsAll As Keyword() = GetAllKeywords()
        'Supress keywords with no CustomKeywords - do not include it in the Scope XML for aggregated EB.
        'It was supress in the keyword level instead of the entity level because we may not know whether the entity is custom at the entity level
        '   until we got all been through all the keywords of the entity.
        If bScopeXML Then keywordsAll = (From x In keywordsAll Where x.InclusionType <> Keyword.InclusionTypes.Excluded).ToArray
        'Only include keywords that are not the lib keywords without site specific parent in the base xml

        'assign a flag for if we include validation info in the export file

        Dim keywordsToOutput = (From x In keywordsAll Where Not (KeywordData.ShouldMerge(x.KeywordData))).ToArray()


        ' IncludeValidateInfo is copied onto each keyword before it is serialized. Temporary
        ' validate keywords are dropped whenever validate info is off. In Scope mode only
        ' Universal keywords are written, into EBdyU, so EBdy stays empty. Otherwise Universal
        ' keywords go to EBdyU and all others to EBdy, using GetXMLForRevision in revision mode
        ' and GetXML in the other modes.
        For Each objKeyword As Keyword In keywordsToOutput
            objKeyword.IncludeValidateInfo = Me.IncludeValidateInfo

            ' If Me.IncludeValidateInfo is false, do not include temporary validate keywords
            If objKeyword.IsTemporaryValidate And Not Me.IncludeValidateInfo Then
                'don't include temp validate keywords at all (or in scope xml)
            ElseIf bScopeXML Then
                'SCOPE_XML: Universal keyword is put into a separate node for aggregated scope xml because it is not lower case.
                If objKeyword.KeywordType = Keyword.KeywordTypes.Universal Then
                    xeBodyUniversal.Add(objKeyword.GetScopeXML(keywordsAll))
                End If
            Else
                'SCOPE_XML: Universal keyword is put into a separate node for db xml since it is not lower case.
                If objKeyword.KeywordType = Keyword.KeywordTypes.Universal Then
                    If bRevisionXML Then
                        xeBodyUniversal.Add(objKeyword.GetXMLForRevision())
                    Else
                        xeBodyUniversal.Add(objKeyword.GetXML(keywordsAll))
                    End If
                Else
                    If bRevisionXML Then
                        xeBody.Add(objKeyword.GetXMLForRevision())
                    Else
                        xeBody.Add(objKeyword.GetXML(keywordsAll))
                    End If
                End If
            End If
        Next objKeyword

        ' The PInf Tpe value is "SYSTEM" only for the SystemOutline entity type; every other type
        ' is labelled "CLAUSE".
        Dim stringOutlineText As String
        If Type = enumEntityType.SystemOutline Then
            stringOutlineText = "SYSTEM"
        Else
            stringOutlineText = "CLAUSE"
        End If

        ' Default used when no usable schedule link exists: isSchedule is false and schedID is
        ' empty.
        Dim xeScheduleLink As XElement = <Schedule isSchedule="false" schedID=""/>
        For Each objScheduleLinkInfo As ScheduleLinkInfo In Me.GetScheduleLinks()
            ' A link counts only when both the link info and the schedule it points to are not
            ' excluded.
            If objScheduleLinkInfo.IsExcluded = False AndAlso objScheduleLinkInfo.ScheduleLink.IsExcluded = False Then
                xeScheduleLink = <Schedule isSchedule="true" schedID=<%= objScheduleLinkInfo.ScheduleID.ToString %>>
                                     <%= objScheduleLinkInfo.ScheduleLink.Title %>
                                 </Schedule>
                ' The first qualifying link wins; any later schedule links are ignored.
                Exit For
            End If
        Next

        ' Starts at 0, so an entity with no source document links reports service level 0.
        Dim serviceLevel As Integer = 0
        For Each sdLink As SourceDocumentEntityLinkInfo In Me.GetSourceDocumentLinks()
            If sdLink.SourceDocumentLink IsNot Nothing Then
                ' The service levels are combined with a bitwise Or rather than summed. For
                ' example, links with levels 1 and 4 give 5, and two links that both have 4 still
                ' give 4. Link infos whose SourceDocumentLink is Nothing add nothing.
                serviceLevel = serviceLevel Or sdLink.SourceDocumentLink.ServiceLevel
            End If
        Next

        ' The OMTags element is always created. In Scope mode it stays empty but is still written
        ' by the non-revision branch, so the Scope output has an empty OMTags.
        Dim xeOfficeMasterTags As New XElement("OMTags")

        If bScopeXML = False Then
            ' Only reports of type OFFICE_MASTER_TAG become OMTag entries, holding the report
            ' name; Nothing entries are skipped.
            For Each objReport As Report In Me.GetReports()
                If objReport IsNot Nothing AndAlso objReport.ReportEnum = Report.enumReportTypes.OFFICE_MASTER_TAG Then
                    xeOfficeMasterTags.Add(<OMTag><%= objReport.ReportName %></OMTag>)
                End If
            Next
        End If

        ' The revision form is a reduced record. It adds FullClauseTitle inside PInf and leaves
        ' out OMTags, the GUID-style metadata, check-out data and creation data. The keyword
        ' bodies inside it come from GetXMLForRevision, and it has no PEnts because parent links
        ' are never built in this mode.
        If bRevisionXML Then
            ' A missing LastModifiedDate is written as Date.MinValue, while a missing
            ' BodyLastModifiedDate becomes an empty string. The prelim elements appear only for a
            ' PreliminaryEntity, because embedding Nothing in an XML literal adds no node.
            Return <Ent>
                       <%= <PInf>
                               <Tpe><%= stringOutlineText %></Tpe>
                               <ClsG><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.Group) %></ClsG>
                               <ClsSG><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.SubGroup) %></ClsSG>
                               <ClsWS><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.Worksection) %></ClsWS>
                               <ClsNum><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.Clause) %></ClsNum>
                               <ClsSuf><%= Me.DisplaySuffix %></ClsSuf>
                               <Ttl><%= Me.Title %></Ttl>
                               <FullClauseTitle><%= Me.ClauseTitleFull %></FullClauseTitle>
                           </PInf> %>
                       <Not><%= Me.Notation %></Not>
                       <CawsNot><%= Me.CAWSNotation %></CawsNot>
                       <ID><%= Me.EntityID %></ID>
                       <serviceLevel><%= serviceLevel %></serviceLevel>
                       <type><%= Convert.ToInt32(Me.Type) %></type>
                       <lastModifiedDate><%= If(Me.LastModifiedDate Is Nothing, Date.MinValue, Me.LastModifiedDate.Value) %></lastModifiedDate>
                       <lastModifiedUserID><%= Me.LastModifiedUserID %></lastModifiedUserID>
                       <bodyLastModifiedDate><%= If(Me.BodyLastModifiedDate Is Nothing, "", Me.BodyLastModifiedDate.Value) %></bodyLastModifiedDate>
                       <isExcluded><%= Me.IsExcluded %></isExcluded>
                       <isParked><%= Me.IsParked %></isParked>
                       <isVisible><%= Me.IsVisible %></isVisible>
                       <isHeading><%= Me.IsHeading.GetValueOrDefault() %></isHeading>
                       <isUserClause><%= Me.IsUserClause.GetValueOrDefault() %></isUserClause>
                       <sortOrder><%= Me.SortOrder.GetValueOrDefault() %></sortOrder>

                       <%= xeScheduleLink %>
                       <%= <!-- Prelims -->
                           %>
                       <%= If(TypeOf Me Is PreliminaryEntity,
                           <prelimCawsNot><%= Me.PrelimNotation %></prelimCawsNot>, Nothing) %>
                       <%= If(TypeOf Me Is PreliminaryEntity,
                           <prelimCawsNum><%= Me.PrelimNum %></prelimCawsNum>, Nothing) %>
                       <%= If(TypeOf Me Is PreliminaryEntity,
                           <alternativeNum><%= Me.GetAlternativeNumber() %></alternativeNum>, Nothing) %>
                       <%= <!-- Entity body -->
                           %>
                       <%= xeBodyUniversal %>
                       <%= xeBody %>
                       <%= <!-- Parent entity links -->
                           %>
                       <%= If(xeParentEntityLinks, Nothing) %>
                   </Ent>

        Else
            ' Used for both the database and Scope forms. Each nullable value is written either as
            ' an empty string, as Date.MinValue for LastModifiedDate, or with a default:
            ' IsClassificationVisible defaults to True and the flags use GetValueOrDefault.
            ' CheckedOutTime uses the "G" general date format. hasComments is True when
            ' GetUserGuidance returns at least one item. PEnts is added only in the database form.
            Return <Ent>
                       <%= <PInf>
                               <Tpe><%= stringOutlineText %></Tpe>
                               <ClsG><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.Group) %></ClsG>
                               <ClsSG><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.SubGroup) %></ClsSG>
                               <ClsWS><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.Worksection) %></ClsWS>
                               <ClsNum><%= Me.CawsLevel(ClassificationItem.enumCawsLevel.Clause) %></ClsNum>
                               <ClsSuf><%= Me.DisplaySuffix %></ClsSuf>
                               <Ttl><%= Me.Title %></Ttl>
                           </PInf> %>
                       <Not><%= Me.Notation %></Not>
                       <CawsNot><%= Me.CAWSNotation %></CawsNot>
                       <GncID><%= Me.GuidanceID %></GncID>
                       <ID><%= Me.EntityID %></ID>
                       <PrimaryClassificationItemID><%= Me.PrimaryClassificationItem.ClassificationItemID %></PrimaryClassificationItemID>
                       <serviceLevel><%= serviceLevel %></serviceLevel>
                       <type><%= Convert.ToInt32(Me.Type) %></type>
                       <isClassificationVisible><%= If(Me.IsClassificationVisible Is Nothing, True, Me.IsClassificationVisible.Value) %></isClassificationVisible>
                       <quavovexPlusID><%= Me.QUAVOVEXPlusID %></quavovexPlusID>
                       <title><%= Me.Title %></title>
                       <bodyXML><%= Me.BodyXml %></bodyXML>
                       <identifierTextValue><%= Me.IdentifierTextValue %></identifierTextValue>
                       <ifcEntityID><%= Me.IfcEntityID %></ifcEntityID>
                       <ifcGUID><%= Me.IfcGUID %></ifcGUID>
                       <ifcIdentifierName><%= Me.IfcIdentifierName %></ifcIdentifierName>
                       <ifcIdentifierValue><%= Me.IfcIdentifierValue %></ifcIdentifierValue>
                       <isPersisted><%= Me.IsPersisted %></isPersisted>
                       <guidanceID><%= Me.GuidanceID %></guidanceID>
                       <costGuidanceID><%= Me.CostGuidanceID %></costGuidanceID>
                       <lastModifiedQUAVOVEXAuthorID><%= Me.LastModifiedQUAVOVEXAuthorID %></lastModifiedQUAVOVEXAuthorID>
                       <lastModifiedQUAVOVEXEditorID><%= Me.LastModifiedQUAVOVEXEditorID %></lastModifiedQUAVOVEXEditorID>
                       <lastModifiedDate><%= If(Me.LastModifiedDate Is Nothing, Date.MinValue, Me.LastModifiedDate.Value) %></lastModifiedDate>
                       <createdUserID><%= Me.CreatedUserID %></createdUserID>
                       <lastModifiedUserID><%= Me.LastModifiedUserID %></lastModifiedUserID>
                       <bodyLastModifiedDate><%= If(Me.BodyLastModifiedDate Is Nothing, "", Me.BodyLastModifiedDate.Value) %></bodyLastModifiedDate>
                       <createdDate><%= If(Me.CreatedDate Is Nothing, Nothing, Me.CreatedDate.Value.ToString()) %></createdDate>
                       <checkedOutUserId><%= Me.CheckedOutUserId %></checkedOutUserId>
                       <checkedOutTime><%= If(Me.CheckedOutTime Is Nothing, "", Me.CheckedOutTime.Value.ToString("G")) %></checkedOutTime>
                       <checkedOutMachine><%= Me.CheckedOutMachine %></checkedOutMachine>
                       <checkedOutLockCount><%= Me.CheckedOutLockCount %></checkedOutLockCount>
                       <quavovexPublicationLabel><%= Me.QUAVOVEXPublicationLabel %></quavovexPublicationLabel>
                       <previousClauseID><%= If(Me.PreviousClauseID Is Nothing, "", Me.PreviousClauseID.GetValueOrDefault()) %></previousClauseID>
                       <linkedClauseID><%= If(Me.LinkedClauseID Is Nothing, "", Me.LinkedClauseID.GetValueOrDefault()) %></linkedClauseID>
                       <annotationText><%= Me.AnnotationText %></annotationText>
                       <sortOrder><%= Me.SortOrder.GetValueOrDefault() %></sortOrder>
                       <status><%= Convert.ToInt32(Me.Status) %></status>
                       <hasComments><%= Me.GetUserGuidance().Count > 0 %></hasComments>
                       <type><%= Convert.ToInt32(Me.Type) %></type>
                       <isExcluded><%= Me.IsExcluded %></isExcluded>
                       <isParked><%= Me.IsParked %></isParked>
                       <isVisible><%= Me.IsVisible %></isVisible>
                       <isHeading><%= Me.IsHeading.GetValueOrDefault() %></isHeading>
                       <isUserClause><%= Me.IsUserClause.GetValueOrDefault() %></isUserClause>
                       <SourceID><%= If(Me.SourceEntityID Is Nothing, "", Me.SourceEntityID.Value) %></SourceID>
                       <OfficeMasterID><%= If(Me.OfficeMasterID Is Nothing, "", Me.OfficeMasterID.Value) %></OfficeMasterID>
                       <LastQUAVOVEXValidatedDate><%= If(Me.LastQUAVOVEXValidatedDate Is Nothing, "", Me.LastQUAVOVEXValidatedDate.Value) %></LastQUAVOVEXValidatedDate>
                       <LastOMValidatedDate><%= If(Me.LastOMValidatedDate Is Nothing, "", Me.LastOMValidatedDate.Value) %></LastOMValidatedDate>
                       <createdDateQUAVOVEX><%= If(Me.CreatedDateQUAVOVEX Is Nothing, Nothing, Me.CreatedDateQUAVOVEX.Value.ToString()) %></createdDateQUAVOVEX>

                       <%= xeOfficeMasterTags %>
                       <%= xeScheduleLink %>
                       <%= <!-- Prelims -->
                           %>
                       <%= If(TypeOf Me Is PreliminaryEntity,
                           <prelimCawsNot><%= Me.PrelimNotation %></prelimCawsNot>, Nothing) %>
                       <%= If(TypeOf Me Is PreliminaryEntity,
                           <prelimCawsNum><%= Me.PrelimNum %></prelimCawsNum>, Nothing) %>
                       <%= If(TypeOf Me Is PreliminaryEntity,
                           <alternativeNum><%= Me.GetAlternativeNumber() %></alternativeNum>, Nothing) %>
                       <%= <!-- Entity body -->
                           %>
                       <%= xeBodyUniversal %>
                       <%= xeBody %>
                       <%= <!-- Parent entity links -->
                           %>
                       <%= If(xeParentEntityLinks, Nothing) %>
                   </Ent>
        End If

    End Function

#End Region

End Class
