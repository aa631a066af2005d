Imports System.ComponentModel
Imports System.Data
Imports System.Text.RegularExpressions
Imports QUAVOVEXMultiplayerManager
Imports DorvaBex.Enums
Imports DorvaBex.Factories
Imports DorvaBex.Repositories

Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable
    Implements IHasUserGuidance

#Region "Keyword Methods"
    ''' <summary>
    ''' Returns a collection of keyword parent links that are associated to this entity.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKeywordLinks() As KeywordLinkInfo()
        Return GetAllKeywordLinks.Where(Function(x) x.ChildEntityID = Me.EntityID).ToArray()
    End Function

    ''' <summary>
    ''' Returns a collection of KeywordParentLinks that are associated to the child entityid passed.
    ''' </summary>
    ''' <param name="targetEntityID">ChildEntityID to test.</param>
    ''' <param name="entityIdsSpidered">List of entityids already parsed</param>
    ''' <param name="parentLinks">Running List of parent keyword links.</param>
    ''' <remarks>Checks the current entity to determine if there are links that define the targetEntityID.  If not, but there are other entitys below it.  It recurses to those entitys listed as children to this entity.</remarks>
    Public Sub HasKeywordLinksForTargetEntitySpidered(ByVal targetEntityID As Guid,
                                                      ByRef parentLinks As List(Of Keyword),
                                                      Optional ByRef entityIdsSpidered As List(Of Guid) = Nothing)
        ' entityIdsSpidered is ByRef and shared across the whole recursion. The outermost call
        ' creates it, so one visited set covers every branch.
        If (entityIdsSpidered Is Nothing) Then entityIdsSpidered = New List(Of Guid)

        'add the current entity id to the list so we don't attempt to LOOP infinitely
        entityIdsSpidered.Add(Me.EntityID)

        'get a list of guid for the current entity keywords
        Dim parentGuids = Me.GetKeywords.Select(Function(x) x.KeywordID).ToList

        'next, get a list of the links (as keywordinfo objects) that belong to any of the keywords.
        Dim targetLinks = ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)().Join(parentGuids, Function(x) x.ParentKeywordID, Function(y) y, Function(x, y) x).ToList

        'Loop over each link and either add the keyword to our list (if the childentityid in the link is the target)
        'or recurse if the childentityid is not one of the entityids already checked.
        For Each keywordLink In targetLinks
            If keywordLink.ChildEntityID = targetEntityID Then
                ' Recursion stops at a match, and the target's own links are not followed.
                parentLinks.Add(keywordLink.ParentKeyword)
            ElseIf Not entityIdsSpidered.Contains(keywordLink.ChildEntityID) Then
                ' The current id is recorded before its links are walked, so each entity is
                ' descended into at most once and cyclic keyword links end.
                keywordLink.ChildEntity.HasKeywordLinksForTargetEntitySpidered(targetEntityID, parentLinks, entityIdsSpidered)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Method returns all keywords regardless of whether or not they are annotated 
    ''' or inherited.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetAllKeywords() As Keyword()
        'Use external method that builds up a collection of all keywords belonging 
        'ot an entity - including those keywords ancestral to this entity.
        Dim objKeywords As Keyword()
        'query to get a list of keywords belonging to the current entity

        objKeywords = ParentSpec.CacheAccessor.Read(Of Keyword).Where(Function(x) x.EntityID = Me.EntityID).OrderBy(Function(x) x.SortOrder).ToArray

        Return objKeywords
    End Function

    ''' <summary>
    ''' Returns a list of keywords that do not have a parent (first-level)
    ''' </summary>
    ''' <returns>Array of Keyword objects</returns>
    Public Overridable Function GetFirstLevelKeywords() As Keyword()
        'Returns a distinct list of all keywords without parents for
        'the current entity - this combines the list for uniterim clauses
        'and the list of an arch/landscape group header.
        Dim objKeywords As Keyword()
        'query to get a list of keywords belonging to the current entity

        objKeywords = ParentSpec.CacheAccessor.Read(Of Keyword).Where(Function(x) (x.EntityID = Me.EntityID) AndAlso (Not x.ParentKeyword IsNot Nothing)).OrderBy(Function(x) x.SortOrder).ToArray
        ' The filter above keeps keywords whose ParentKeyword is Nothing, written as a double
        ' negative.
        Return objKeywords
    End Function

    ''' <summary>
    ''' Returns all keywords AND user guidance for the entity.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetKeywords() As Keyword()
        'Returns a distinct list of inherited keywords along with user-chosen
        'keywords - DOES NOT return user guidance which would be returned by 
        'GetGuidance. 
        Dim objKeywords As Keyword()

        objKeywords = ParentSpec.CacheAccessor.Read(Of Keyword).Where(Function(x) (x.EntityID = Me.EntityID) AndAlso (x.Type <> Keyword.enumItemType.UserGuidance)). _
            OrderBy(Function(x) x.SortOrder).ToArray

        Return objKeywords
    End Function

    ''' <summary>
    ''' Method returns only those keywords that are defined as UNIVERSAL keywords for the current entity
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetUniversalKeywords() As Keyword()
        Dim objKeywords As Keyword()

        objKeywords = ParentSpec.CacheAccessor.Read(Of Keyword).Where(Function(x) (x.EntityID = Me.EntityID) AndAlso (x.Type = Keyword.enumItemType.Universal)). _
            OrderBy(Function(x) x.SortOrder).ToArray

        Return objKeywords
    End Function

    ''' <summary>
    ''' Method returns the current list of LOCAL relational keywords for the entity.
    ''' </summary>
    ''' <returns>Array of Keyword objects</returns>
    Public Overridable Function GetRelationalKeywords() As Keyword()
        Dim objKeywords As Keyword()

        ' Both local and active relational types count as relational here.
        objKeywords = ParentSpec.CacheAccessor.Read(Of Keyword).Where(Function(x) (x.EntityID = Me.EntityID) AndAlso (x.Type = Keyword.enumItemType.LocalRelational OrElse x.Type = Keyword.enumItemType.ActiveRelational)). _
            OrderBy(Function(x) x.SortOrder).ToArray

        Return objKeywords
    End Function

    ''' <summary>
    ''' Method returns a list of parent keywords for the current entity - used to enhance the keyword picker.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetParentKeywordLinks() As KeywordLinkInfo()
        'Returns a complete list of ALL teh keywords linked as "parents" whether
        'their source came from the current entity or a parent entity
        Return ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo).Where(Function(objKeywordLinkInfo) objKeywordLinkInfo.ChildEntityID = Me.EntityID). _
            Select(Function(objKeywordLink) objKeywordLink).ToArray

    End Function

    ''' <summary>
    ''' Method returns the Arch/Landscape Keyword of type system/manufacturer.  This is retrieved by the end user
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSystemManufacturerKeyword() As Keyword
        Dim objKeyword As Keyword
        ' Only the first System keyword by sort order is returned, and Nothing when there is none.
        objKeyword = ParentSpec.CacheAccessor.Read(Of Keyword).Where(Function(x) (x.EntityID = Me.EntityID) AndAlso (x.Type = Keyword.enumItemType.System)). _
            OrderBy(Function(x) x.SortOrder).FirstOrDefault
        Return objKeyword
    End Function

    ''' <summary>
    ''' Method will return a list of IDENTIFIER keywords encompassing universal and type. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRelatedIdentifierKeywords() As List(Of Keyword)
        'first, get all universal keywords
        Dim keywords = ParentSpec.GetAllUniversalKeywords.Where(Function(x) x.IsIdentifier).ToList


        'next, get identifier keywords from other from database.  This call will return 
        'short IDs from other spec files.
        Dim objResults As New List(Of Keyword)
        Using cn As IDbConnection = ConnectionFactory.GetIDBConnection(ParentSpec.URL)
            cn.Open()
            Using repository As New KeywordRepository(Me.ParentSpec, cn)
                ' The repository receives this notation and the IDs of the universal identifier
                ' keywords already gathered.
                objResults = repository.GetTypeIdentifierKeywordsForNotation(Me.Notation, keywords.Select(Function(x) x.KeywordID).ToList)
            End Using
            cn.Close()
        End Using

        ' Union drops duplicates by Keyword equality, keeping the cached universal identifiers
        ' first.
        Return keywords.Union(objResults).ToList
    End Function

    ''' <summary>
    ''' Strictly a method of repriviing keywords - it IS NOT possible to sort these keywords
    ''' by sort order as the historical database module does not have this knowledge of this column.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLatestTypeKeyword() As Keyword
        Dim objKeyword As Keyword
        ' The cached lookup filters on type and this entity and returns the first match in cache order. The
        ' database fallback below filters by this entity and orders by sort order.
        objKeyword = (From objKey In ParentSpec.CacheAccessor.Read(Of Keyword)()
                          Where objKey.Type = Keyword.enumItemType.Repriviatization AndAlso objKey.EntityID = Me.EntityID
                            Select objKey).FirstOrDefault
        'look up the latest repriviatized
        'keyword from the database if none is cached.
        If objKeyword Is Nothing Then
            Dim objKeywords As New List(Of Keyword)
            ' This is reached only when the cache holds no repriviatization keyword.
            Using cn As IDbConnection = DorvaBex.Factories.ConnectionFactory.GetIDBConnection(ParentSpec.URL)
                cn.Open()
                Using repository As New KeywordRepository(Me.ParentSpec, cn)
                    objKeywords = (From objKey As Keyword In repository.GetByParentEntityID(Me.EntityID())
                                      Where objKey.Type = Keyword.enumItemType.Repriviatization).ToList
                    ' Null sort orders count as 0 and ties break on Code, and LastOrDefault takes
                    ' the highest. Example: sort orders 1, 2 and 2, with codes A and B on the
                    ' twos, picks the 2/B keyword.
                    objKeyword = objKeywords.OrderBy(Function(y) y.SortOrder.GetValueOrDefault).
                        ThenBy(Function(z) z.Code).LastOrDefault
                End Using
                cn.Close()
            End Using

        End If

        Return objKeyword
    End Function
#End Region

#Region "Report Methods"

    Public Overridable Function GetReports() As Report()
        'Returns a list of hyperlinks that are associated
        'with the current Entity Object
        Dim objReports As IEnumerable(Of Report)
        objReports = ParentSpec.CacheAccessor.Read(Of EntityReportLinkInfo).Where(Function(objItem) objItem.SourceEntityID = Me.EntityID). _
            Select(Function(x) x.ReportAlias)
        objReports = objReports.OrderBy(Function(x) x.Name)
        Return objReports.ToArray

    End Function

#End Region

#Region "User Guidance Methods"

    Public Overridable Function GetUserGuidance() As UserGuidance()
        'Returns the ClassificationItem Guidance that is set by the user
        Return ParentSpec.CacheAccessor.Read(Of UserGuidance).Where(Function(objGuidance) objGuidance.EntityID = Me.EntityID).Select(Function(objGuidance) objGuidance).ToArray
    End Function

    Public Sub AddUserGuidance(ByVal objGuidance As UserGuidance)
        ParentSpec.CacheAccessor.AddUserGuidanceToCache(objGuidance)
    End Sub


#End Region

#Region "ContractLink Methods"

    Public Function GetContractLinks() As ContractLinkInfo()
        Return ParentSpec.CacheAccessor.Read(Of ContractLinkInfo).Where(Function(ByVal objContract As ContractLinkInfo) objContract.SourceID = Me.EntityID).ToArray
    End Function

#End Region

#Region "External Document Methods"

    ''' <summary>
    ''' Returns a list of documents associated with the entity.
    ''' </summary>
    ''' <returns>ExternalDocument[]</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2012.04.04 - Updated so that once filtered by keyword, 
    ''' the list of documents are competed to fairly distribute them across all filter sets.  
    ''' </history>
    Function GetExternalDocuments() As ExternalDocument()
        'Returns all unique external documents by determining filtered 
        'keyword state and then comparing
        Dim objDocuments As List(Of Keyword) = GetKeywords().ToList
        Dim arrDocuments As New List(Of ExternalDocument)
        ' Counts cached entities sharing this entity's parent, which includes this entity when it
        ' is cached. The count is the divisor below, and zero returns an empty array before any
        ' division.
        Dim intParentEntitys As Integer = ParentSpec.CacheAccessor.Read(Of Entity)().Where(Function(x) x.ParentEntityID = Me.ParentEntityID).Count

        'Test to see if we need to return anything
        If intParentEntitys = 0 Then Return arrDocuments.ToArray

        'time to get the list of documents broken down by keyword association...
        Dim objFilteredDocuments As List(Of IEnumerable(Of ExternalDocument)) = _
                                 (From objKeyword In objDocuments, objDocument In ParentSpec.CacheAccessor.Read(Of ExternalDocument)()
                                          Where Not objDocument Is Nothing _
                                     And objKeyword.KeywordID = objDocument.KeywordID _
                                     And objDocument.IsFiltered = (objKeyword.Type = Keyword.enumItemType.FilterNotes) _
                                     And objDocument.IsWorkflow = (objKeyword.Type = Keyword.enumItemType.Workflow) _
                                     And objDocument.IsAmendment = (objKeyword.Type = Keyword.enumItemType.Amendment)
                                          Group objDocument By ContentsType = objDocument.ContentsType, _
                                                               ImportantNotesType = objDocument.ImportantNotesType _
                                          Into GroupItems = Group
                                    Select ObjectGroup = GroupItems).ToList()
        ' Each group holds documents sharing ContentsType and ImportantNotesType. A document joins
        ' only to this entity's non-guidance keywords whose type agrees with its filtered,
        ' workflow and amendment flags.
        For Each objDocSet In objFilteredDocuments
            ' CInt rounds the quotient half to even, so 5 documents over 2 sibling entities gives
            ' 2 each and 7 over 2 gives 4. A group with no more documents than half the sibling
            ' count gives 0 and contributes nothing.
            Dim intChunkSize As Integer = CInt(objDocSet.Count / intParentEntitys)
            Dim arrDocs As List(Of ExternalDocument)
            ' Persisted entities draw from the unprotected documents and unpersisted ones from the
            ' protected documents. Take keeps the first intChunkSize of those in group order.
            If IsPersisted = True Then
                arrDocs = (From objDocument In objDocSet
                              Where objDocument.IsProtected = False
                               Take intChunkSize).ToList
            Else
                arrDocs = (From objDocument In objDocSet
                              Where objDocument.IsProtected = True
                               Take intChunkSize).ToList
            End If
            arrDocuments.AddRange(arrDocs)
        Next

        ' IsValid filters after chunking, so an entity can receive fewer than intChunkSize
        ' documents from a group.
        Return arrDocuments.Where(Function(x) IsValid(x)).ToArray
    End Function
#End Region

#Region "ScheduleLink Methods"

    Public Overridable Function GetScheduleLinks() As ScheduleLinkInfo()
        'Gets a list of ScheduleLinks as ScheduleLinkInfo ojbects
        'Entity property references the Schedule Object
        Dim objScheduleLinkInfo As IEnumerable(Of ScheduleLinkInfo)
        objScheduleLinkInfo = ParentSpec.CacheAccessor.Read(Of ScheduleLinkInfo).Where(Function(objLink) objLink.EntityID = Me.EntityID)
        Return objScheduleLinkInfo.ToArray
    End Function

    ''' <summary>
    ''' Method returns a Schedule object from the linked collection.
    ''' Returns Nothing if no schedule is found.
    ''' </summary>
    Public Overridable ReadOnly Property Schedule() As Object
        Get
            ' Only the first linked schedule is returned.
            If HasScheduleLinks Then
                Return Me.GetScheduleLinks.Select(Function(objSchedule) objSchedule.Schedule).FirstOrDefault
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region "Label Methods"
    Public Overridable Function GetLabels() As LabelLinkInfo()
        Return ParentSpec.CacheAccessor.Read(Of LabelLinkInfo).Where(Function(objLink) objLink.EntityID = Me.EntityID).ToArray
    End Function
#End Region

#Region "SourceDocumentEntityInfo Methods"

    Public Overridable Function GetSourceDocumentLinks() As SourceDocumentEntityLinkInfo()
        'Returns the source document object that defines the current clause
        Return ParentSpec.CacheAccessor.Read(Of SourceDocumentEntityLinkInfo).Where(Function(x) x.EntityID = Me.EntityID).Select(Function(y) y).ToArray
    End Function

    Public Function GetSourceDocuments() As SourceDocument()
        ' Links whose SourceDocument is Nothing are dropped.
        Return GetSourceDocumentLinks.Where(Function(x) Not x.SourceDocument Is Nothing).Select(Function(y) y.SourceDocument).ToArray
    End Function
#End Region

#Region "Spaces"

    Public Function GetSpaces() As SpaceEntityLinkInfo()
        'Returns a list of sspaces that have been "defined" as being linked to this
        'particular clause - note that there may not be any defined...and in this
        'case, you take the inherited values.  Use GetInheritedSpaces to implement
        'this functionality in a subclass.
        Dim objSpaces As IEnumerable(Of SpaceEntityLinkInfo) = ParentSpec.CacheAccessor.Read(Of SpaceEntityLinkInfo).Where(Function(objLink) objLink.EntityID = Me.EntityID)
        Return objSpaces.ToArray
    End Function

#End Region

#Region "CAWS Notation"

    ''' <summary>
    ''' Method returns the full notation for the ClassificationItem
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Calls the parent ClassificationItem's property for CAWSNotation</remarks>
    Public ReadOnly Property CAWSNotation() As String
        Get
            ' Without a primary classification item, this returns an empty string.
            If Not Me.PrimaryClassificationItem Is Nothing Then Return Me.PrimaryClassificationItem.CAWSNotation
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Make this a read-only entity since there can be no other string to set the notation.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CAWSNotationShort() As String
        Get
            If Not Me.PrimaryClassificationItem Is Nothing Then Return Me.PrimaryClassificationItem.CAWSNotationShort
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property CAWSNotation(ByVal objCawsLevel As DorvaBex.ClassificationItem.enumCawsLevel) As String
        Get
            If Not Me.PrimaryClassificationItem Is Nothing Then Return Me.PrimaryClassificationItem.CAWSNotation(objCawsLevel)
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Notation() As String
        Get
            Dim strReturn As String = String.Empty
            If Me.PrimaryClassificationItem IsNot Nothing Then
                strReturn = Me.PrimaryClassificationItem.Notation
            End If
            Return strReturn
        End Get
    End Property

    Public ReadOnly Property FormatedNotation() As String
        Get
            ' Returns Nothing, not an empty string, when there is no notation. Example: 01_51_23
            ' becomes 01-51-23 and then 01-51/23, where only the last hyphen becomes a slash, and
            ' existing hyphens count too.
            Dim strReturn As String = Nothing

            If Not String.IsNullOrEmpty(Me.Notation) Then
                strReturn = Me.Notation.Replace("_", "-")
                Dim intHyphen As Integer = strReturn.LastIndexOf("-")
                If intHyphen >= 0 Then
                    strReturn = strReturn.Remove(intHyphen, 1).Insert(intHyphen, "/")
                End If
            End If
            Return strReturn
        End Get
    End Property

    ''' <summary>
    ''' Method returns the Notation code with alpha characters as equivalents
    ''' regardless of USER CLAUSE CODE.  (i.e. 015123_a => 015123_A)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property PrelimNotation() As String
        Get
            Dim strNotation As String = String.Empty
            strNotation = Me.Notation
            If Not Me.IsUserClause.GetValueOrDefault Then
                ' For standard clauses, a letter after an underscore is dropped and one trailing
                ' letter is removed, so 01_A10b becomes 01_10. User clauses keep the notation
                ' unchanged.
                strNotation = Regex.Replace(strNotation, "_[A-Za-z]", "_")
                strNotation = Regex.Replace(strNotation, "[A-Za-z]{1}$", "")
            End If
            Return strNotation
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property PrelimNum() As String
        Get
            Dim strNumber As String = String.Empty
            strNumber = Me.CAWSNotation(ClassificationItem.enumCawsLevel.ClauseDisplayForPrelims)
            If Not Me.IsUserClause.GetValueOrDefault Then
                ' Strips one leading and one trailing letter for standard clauses, so A12b becomes
                ' 12.
                strNumber = Regex.Replace(strNumber, "^[A-Za-z]{1}", "")
                strNumber = Regex.Replace(strNumber, "[A-Za-z]{1}$", "")
            End If
            Return strNumber
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property SortPrelimNum() As Integer
        Get
            Dim strNumber As String = String.Empty
            Dim intReturn As Integer = 0
            strNumber = Me.PrelimNum
            ' A failed parse leaves 0, so a prelim number that is not numeric after stripping
            ' sorts as 0.
            Integer.TryParse(strNumber, intReturn)
            Return intReturn
        End Get
    End Property

    Public Function GetAlternativeNumber() As Integer?
        'first check to see if the contract number has been set
        'call to contract link to get user incrementation (if any).
        Dim strContaract As String = ParentSpec.ContractNumber
        If Not String.IsNullOrEmpty(strContaract) Then
            Dim objContractLink As ContractLinkInfo = Nothing
            ' Matches a contract link on the same parent whose LinkSourceID text equals this
            ' notation. Nothing is returned when the spec has no contract number or no link
            ' matches.
            objContractLink = ParentSpec.CacheAccessor.Read(Of ContractLinkInfo)().
                Where(Function(x) (x.ParentEntityID = Me.ParentEntityID) AndAlso (x.LinkSourceID.ToString = Me.Notation)).
                Select(Function(y) y).FirstOrDefault
            If Not objContractLink Is Nothing Then
                Return objContractLink.AlternativeNum
            End If
        End If
        Return Nothing
    End Function

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property SortNotation() As String
        Get
            Dim strNotation As String = String.Empty
            Dim pattern As String

            'Added QUAVOVEX Defines renumbering
            strNotation = Me.Notation
            ' Preliminary standard clauses get the PrelimNotation treatment, keeping the
            ' underscore. Other entities lose each underscore together with the letter after it.
            ' Example with SortOrder 3: preliminary 01_A10b gives 01_10_3, and a non-preliminary
            ' 01_A10 gives 0110_3.
            If Me.Type = enumEntityType.Preliminary Then
                If Not Me.IsUserClause.GetValueOrDefault Then
                    strNotation = Regex.Replace(strNotation, "_[A-Za-z]", "_")
                    strNotation = Regex.Replace(strNotation, "[A-Za-z]{1}$", "")
                End If
            Else
                'renumbering should be done only to preliminary entities
                pattern = "_[A-Za-z]"
                strNotation = Regex.Replace(strNotation, pattern, "")
            End If
            ' A missing SortOrder is appended as 0.
            Return strNotation & "_" & SortOrder.GetValueOrDefault
        End Get
    End Property

#End Region

#Region "Clause Prune Section"

    ''' <summary>
    ''' Returns the IDs, as strings, of clauses in objClauses that have fewer than two keyword links
    ''' as child. An empty input is returned as it is.
    ''' </summary>
    Public Shared Function GetClausesToRemove(ByVal objSpec As Specification, ByVal objClauses As String()) As String()
        'THIS IS ONE OF THE MOST CRITICAL SECTIONS IN THE APPLICATION.  THIS IS WHERE USER CLAUSES ARE GETTING REMOVED FROM
        '* the preliminary clause being deleted
        '* the corresponding linkassociations for the user clauses in the preliminary clause
        '
        'first, check if the number of user clauses is zero.  If so, return the array
        '(which is an empty array, BTW, denoting that there is nothing to delete).
        If objClauses.Length = 0 Then Return objClauses

        'instantiate a couple of placeholders
        Dim objEntities As New List(Of Guid)
        'as well as list of keywordlink objects which define the association
        Dim objPreliminaryLinks As New List(Of KeywordLinkInfo)
        Dim objUserLinks As New List(Of KeywordLinkInfo)
        Dim objLinks As New List(Of KeywordLinkInfo)
        Dim arrReturnValue As New List(Of String)
        'loop over each value in the array by first making sure a string can be transformed
        'into a guid.
        Dim objClauseID As Guid
        ' Distinct drops repeated strings, and values that are not GUIDs are skipped, so they
        ' never appear in the result.
        For Each strValue As String In objClauses.Distinct()
            If Guid.TryParse(strValue, objClauseID) Then
                'add the value to the collection.
                objEntities.Add(objClauseID)
            End If
        Next

        'use the entityId collection as a filter for a better performant query
        'refactored section to trim up keywordlinks to those child entities only.
        '        collection will grow at this point, but number should approach two (2).
        'create new objects as the QUAVOVEXDbObject is freed after a new connection is created and
        ',  Entity -> ProtectedEntity -> PreliminaryEntity system is entirely protected.
        Using cn As IDbConnection = DorvaBex.Factories.ConnectionFactory.GetIDBConnection(objSpec.URL)
            cn.Open()
            Using repository As New KeywordLinkInfoRepository(objSpec, cn)
                objPreliminaryLinks = repository.GetByEntityIds(objEntities).ToList
            End Using
            cn.Close()
        End Using

        ' at this point, I want to get all of the user link that are associated to the parent
        'entities.
        objUserLinks = objEntities.
                SelectMany(Function(intEntityId) objSpec.CacheAccessor.Read(Of KeywordLinkInfo).Where(Function(x) x.ChildEntityID = intEntityId)).
                Where(Function(objLink) objLink.ParentKeyword.Type = Keyword.enumItemType.UserGuidance).ToList

        ' When both lists are empty, objLinks stays the empty list created above, so every parsed
        ' entity is returned for removal.
        If objUserLinks.Any() AndAlso objPreliminaryLinks.Any() Then
            objLinks = objUserLinks.Union(objPreliminaryLinks).ToList
        ElseIf Not objUserLinks.Any Then
            objLinks = objPreliminaryLinks
        ElseIf Not objPreliminaryLinks.Any Then
            objLinks = objUserLinks
        End If

        'loop over each item in the entity array, get the keywordlink objects of type guidance and check to see that the link only belongs once.
        'if more than one, it is being used as a standard clause else only in this one so delete.
        For Each objEntity In objEntities
            Dim objFilteredLinks = objLinks.Where(Function(x) (x.ChildEntityID = objEntity)).ToList
            ' An entity is kept only when two or more links name it as child. Zero or one link
            ' marks it for removal, and a link present in both lists counts once after the union.
            ' Example: a clause with a single guidance link and no database link is returned,
            ' while one with a guidance link and a database link is kept.
            If objFilteredLinks.Count < 2 Then
                ' Guid.ToString gives the lowercase hyphenated form, so the returned strings need
                ' not match the caller's text character for character.
                arrReturnValue.Add(objEntity.ToString)
            End If
        Next

        Return arrReturnValue.ToArray()
    End Function

    ''' <summary>
    ''' There is not currently an investigation into how this is handled within the dataset.  
    ''' </summary>
    ''' <param name="objSpec"></param>
    ''' <param name="strCawsNotation"></param>
    ''' <returns></returns>
    Public Shared Function GetNextSortOrder(ByVal objSpec As Specification, ByVal strCawsNotation As String) As Integer
        'get a list of the entity views from the database
        Dim intReturn As Integer = Nothing
        ' Any failure in either lookup is caught, and the method returns 0, the value intReturn
        ' holds from its declaration.
        Try
            'Create seperate queries to the DB to gather what is committed and what is in flight
            Dim intCount As Integer = 0
            Dim committedIds = From e In objSpec.GetEntitiesByCawsNotation(strCawsNotation)
                    Select e.EntityID
            Dim checkedOutIds = From e In objSpec.MultiplayerManager.GetItemsByNotation(strCawsNotation, CheckoutAction.ViewSpecification)
                    Select e.ID
            ' Union removes IDs present in both sources, so an entity that is committed and also
            ' checked out counts once. Example: 3 committed, 2 checked out and 1 in both gives 4.
            ' allIds is deferred, so Any and Count each run both queries.
            Dim allIds = committedIds.Union(checkedOutIds)

            If allIds IsNot Nothing AndAlso allIds.Any Then intCount = allIds.Count

            intReturn = intCount
        Catch ex As Exception
            Debug.WriteLine("Unable to get next sort order")
        End Try
        Return intReturn
    End Function

#End Region

#Region " Add/Update Methods "

    ''' <summary>
    ''' This method overrides the base class's raise add notification functionality and adds the a new element into the hash table to represent the parent entities according to the parent system.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RaiseAddNotification()
        ' The base notification is raised before this one is posted.
        MyBase.RaiseAddNotification()

        Dim arrParentSystemIDs As Guid() = GetParentSystemIDsSpidered()
        Dim arrParentEntitys As Entity() = GetParentEntities
        Const DATA_KEY As String = "Specification"

        'define a hashtable HERE in order to post a notwork event to eveeryone - updating the screen.
        Dim objHashTemp As New Hashtable
        ' Listeners read these hashtable keys by name, so the key text and value types must stay
        ' as they are. Hashtable.Add throws if a key is added twice.
        objHashTemp.Add(DATA_KEY, Me.ParentSpec)

        'NOW get the parent system IDs so that we can add them one at a time below to the HASHTABLE
        objHashTemp.Add("ParentSystems", arrParentSystemIDs)
        objHashTemp.Add("ParentEntitys", arrParentEntitys)

        'finally, pass the hashtable as a second paramter into the post notification method.
        NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.Add", Me, objHashTemp)
    End Sub

    ''' <summary>
    ''' This method acts on the raise update notification to post an event to all listeners.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RaiseUpdateNotification()
        MyBase.RaiseUpdateNotification()

        Dim blnStatusNotification As Boolean
        ' Update sends GetParentSystemIDs, while the add and delete notifications send
        ' GetParentSystemIDsSpidered.
        Dim arrParentSystemIDs As Guid() = GetParentSystemIDs()
        Dim arrParentEntitys As Entity() = GetParentEntities
        Const DATA_KEY As String = "Specification"

        'define a hashtable HERE in order to post a network event to everyone - updating the screen.
        Dim objHashTemp As New Hashtable
        objHashTemp.Add(DATA_KEY, Me.ParentSpec)

        'we need to know WHICH attribute changed because if the status changes, 
        'then we need to pass a flag to the notificationcenter that we are
        'backing back a "special" notification
        blnStatusNotification = Changes.Keys.Cast(Of Object).Where(Function(x) x.ToString = "Status").Any
        objHashTemp.Add("StatusChanged", blnStatusNotification)

        'Whether it is simple Update Notification or not.

        Dim blnSimpleUpdateNotification As Boolean = True
        ' SimpleUpdate is false only when Type is among the changes.
        If Changes.ContainsKey("Type") = True Then
            blnSimpleUpdateNotification = False
        End If
        objHashTemp.Add("SimpleUpdate", blnSimpleUpdateNotification)


        objHashTemp.Add("ParentSystems", arrParentSystemIDs)
        objHashTemp.Add("ParentEntitys", arrParentEntitys)

        objHashTemp.Add("SuffixVisible", Me.ShowSuffix)

        'finally, pass the hashtable as a second paramter into the post notification method.
        NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.Update", Me, objHashTemp)
    End Sub

    ''' <summary>
    ''' This method overrides the base class's method for raise update notification with a new hash table element to represent the parent systems and parent entities that were deleted.
    ''' </summary>
    ''' <param name="entitiesRemoved">Array of Guids</param>
    ''' <remarks></remarks>
    Public Overloads Sub RaiseDeleteNotification(ByVal entitiesRemoved As Guid())
        MyBase.RaiseDeleteNotification(entitiesRemoved)

        Const DATA_KEY As String = "Specification"

        'define a hashtable HERE in order to post a notwork event to eveeryone - updating the screen.
        Dim objHashTemp As New Hashtable
        objHashTemp.Add(DATA_KEY, m_objParentSpec)

        'NOW get the parent system IDs so that we can add them one at a time below to the HASHTABLE
        objHashTemp.Add("ParentSystems", GetParentSystemIDsSpidered())
        objHashTemp.Add("EntitiesRemoved", entitiesRemoved)

        'finally, pass the hashtable as a second paramter into the post notification method.
        NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.Remove", Me, objHashTemp)
    End Sub

    Public Overloads Sub Add(Optional ByVal bSuppressNotification As Boolean = False, Optional ByVal objEditorIDs As List(Of Guid) = Nothing, Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        ' SystemOutline entities pass Nothing to the base Add, and other entities default to their
        ' parent system IDs.
        If objEditorIDs Is Nothing Then objEditorIDs = If(Me.Type = enumEntityType.SystemOutline, Nothing, Me.GetParentSystemIDs.ToList)
        MyBase.Add(bSuppressNotification, objEditorIDs, saveQueueItemType)

        'finally, pass the hashtable as a second paramter into the post notification method.
        If Not bSuppressNotification Then
            Dim objHashTemp As New Hashtable
            Const DATA_KEY As String = "Specification"

            'define a hashtable HERE in order to post a notwork event to eveeryone - updating the screen.
            objHashTemp.Add(DATA_KEY, Me.ParentSpec)

            'NOW get the parent system IDs so that we can add them one at a time below to the HASHTABLE
            objHashTemp.Add("ParentSystems", If(objEditorIDs Is Nothing, New Guid() {}, objEditorIDs.ToArray))

            'finally, pass the hashtable as a second paramter into the post notification method.
            NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.Add", Me, objHashTemp)
        End If
    End Sub

    Public Overrides Sub Update(Optional ByVal objEditorIDs As System.Collections.Generic.List(Of System.Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        Update(False, objEditorIDs, saveQueueItemType)
    End Sub
#End Region
End Class
