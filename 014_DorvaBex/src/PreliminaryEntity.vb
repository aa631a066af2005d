Public Class PreliminaryEntity
    Inherits Entity

    ''' <summary>
    ''' Custom constructor
    ''' </summary>
    ''' <param name="objParent">Specification object containing this entity</param>
    Public Sub New(objParent As QUAVOVEXSpecObject)
        MyBase.New(objParent)
    End Sub

    ''' <summary>
    ''' Default constructor to support Add/Remove template
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Static method to instantiate a new PreliminaryEntity
    ''' </summary>
    ''' <param name="objParent">Parent spec for the new PreliminaryEntity</param>
    ''' <returns>New PreliminaryEntity instance</returns>
    Public Shared Function CreateNewEntity(objParent As QUAVOVEXSpecObject) As PreliminaryEntity
        Dim objEntity As New PreliminaryEntity(objParent)

        ' Each new entity gets a fresh ID and a local-time creation date.
        objEntity.EntityID = Guid.NewGuid()
        objEntity.CreatedDate = Date.Now

        Return objEntity
    End Function


    ''' <summary>
    ''' Returns the entity type
    ''' </summary>
    Public Overrides ReadOnly Property Type As Entity.enumEntityType
        Get
            Return enumEntityType.Preliminary
        End Get
    End Property


    ''' <summary>
    '''  Creates a new clone of this entity
    ''' </summary>
    ''' <param name="strNewClauseNumber">Clause number to assign to the clone</param>
    ''' <returns>New clause</returns>
    Public Function ClonePrelimEntity(strNewClauseNumber As String,
                                      strSuffix As String,
                                      strNewTitle As String,
                                      bCheckOut As Boolean,
                                      saveType As SaveListItemType,
                                      Optional sortOrder As Integer? = Nothing) As PreliminaryEntity

        ' Clone takes sortOrder before saveType, the reverse of this method's parameter order.
        Return Clone(strNewClauseNumber, strSuffix, strNewTitle, bCheckOut, sortOrder, saveType)

    End Function

    ''' <summary>
    '''  Creates a new clone of this clause
    ''' </summary>
    ''' <param name="strNewClauseNumber">Clause number to assign to the clone</param>
    ''' <param name="saveType">SaveListItemType containing the Guid values of the new objects</param>
    ''' <returns>New clause</returns>
    ''' <remarks>Copies all data contained by the clause</remarks>
    Private Overloads Function Clone(strNewClauseNumber As String, strSuffix As String, strNewTitle As String, bCheckOut As Boolean, sortOrder As Integer?, saveType As SaveListItemType) As Entity

        Try

            'Declare a null GUID to be passed to the insert methods
            Dim guNullList As List(Of Guid) = Nothing

            'Create the default GUID list with a single value from the SaveListItemType
            'enumeration.  This will result in all new entities created from associated
            'CopyTo() methods and constructors to receive a new EditorID guid in their 
            'EditorID list.  
            If saveType = SaveListItemType.Editor Then
                Dim guEditorIDs(0) As Guid
                ' In Editor mode every insert in this clone is tagged with the source's parent
                ' classification item ID; .Value throws if that parent ID is Nothing.
                guEditorIDs(0) = Me.PrimaryClassificationItem.ParentClassificationItemID.Value
                guNullList = New List(Of Guid)(guEditorIDs)
            End If

            Dim NewEntity As New PreliminaryEntity

            With NewEntity
                .EntityID = Guid.NewGuid
                .AnnotationText = Me.AnnotationText
                .BodyXml = Me.BodyXml
                ' Check-out state is copied only on request; otherwise the clone starts checked
                ' in.
                If bCheckOut Then
                    .CheckedOutTime = Me.CheckedOutTime
                    .CheckedOutUserId = Me.CheckedOutUserId
                End If
                ' The creation date and user come from the source, not the time of cloning.
                .CreatedDate = Me.CreatedDate
                .CreatedUserID = Me.CreatedUserID
                .GuidanceID = Me.GuidanceID
                .IdentifierTextValue = Me.IdentifierTextValue
                .IfcEntityID = Me.IfcEntityID
                .IfcGUID = Me.IfcGUID
                .IfcIdentifierName = Me.IfcIdentifierName
                .IfcIdentifierValue = Me.IfcIdentifierValue
                .IsClassificationVisible = Me.IsClassificationVisible
                ' A clone is always flagged as a user clause, whatever the source was.
                .IsUserClause = True
                .IsHeading = Me.IsHeading
                .LastModifiedQUAVOVEXAuthorID = Me.LastModifiedQUAVOVEXAuthorID
                .LastModifiedQUAVOVEXEditorID = Me.LastModifiedQUAVOVEXEditorID
                .LinkedClauseID = Me.LinkedClauseID
                .QUAVOVEXPlusID = Me.QUAVOVEXPlusID
                .QUAVOVEXPublicationLabel = Me.QUAVOVEXPublicationLabel
                .ParentSpec = Me.ParentSpec
                .PreviousClauseID = Me.PreviousClauseID
                .SourceEntityID = Me.SourceEntityID
                .OfficeMasterID = Me.OfficeMasterID
                ' An empty suffix is stored as Nothing, and an empty title keeps the source title.
                .Suffix = If(String.IsNullOrEmpty(strSuffix), Nothing, strSuffix)
                .Title = If(String.IsNullOrEmpty(strNewTitle), Me.Title, strNewTitle)

                'If the number has no value don't assign new CI/ECI
                If String.IsNullOrEmpty(strNewClauseNumber) Then
                    ' With no clause number the clone points at the source's own classification
                    ' item and no new entity link is made, so both entities share one item.
                    .PrimaryClassificationItemID = Me.PrimaryClassificationItem.ClassificationItemID
                Else
                    'Create a PARA CI
                    Dim CINew As ClassificationItem = Me.PrimaryClassificationItem.Clone(strNewClauseNumber)
                    'Add it to the current CI branch and specification
                    CINew.Add(False, guNullList, saveType)

                    'create an entity link to the parent entity - we do not define the clause mefa
                    Dim CIEntNew As ClassificationItemEntityLinkInfo = ClassificationItemEntityLinkInfo.CreateClassificationItemEntityLinkInfo(CINew, NewEntity)

                    'add the link
                    CIEntNew.Add(False, guNullList, saveType)
                    ' Set only after the new item and its link have been added.
                    .PrimaryClassificationItemID = CINew.ClassificationItemID
                End If

                ' Only a missing sortOrder falls back to GetNextSortOrder; an explicit value,
                ' including 0, is kept.
                .SortOrder = If(sortOrder Is Nothing, GetNextSortOrder(Me.ParentSpec, Me.GuidanceID), sortOrder.Value)

            End With

            'Copy the top level keywords to the new entity
            Dim objKeywords As Keyword() = Me.GetAllKeywords()
            For Each objKeyword As Keyword In objKeywords
                ' Only root keywords are passed to Clone; child keywords are skipped in this loop.
                If objKeyword.ParentKeyword Is Nothing Then
                    objKeyword.Clone(NewEntity, Nothing, guNullList)
                End If
            Next

            'Copy the source document links to the new entity
            For Each objSourceLink As SourceDocumentEntityLinkInfo In Me.GetSourceDocumentLinks()
                Dim objNewLink As SourceDocumentEntityLinkInfo = SourceDocumentEntityLinkInfo.CreateSourceDocumentEntityLinkInfo(NewEntity, objSourceLink.SourceDocumentLink)
                objNewLink.Add(False, guNullList, saveType)
            Next

            'Call the Add method
            Dim bSave As Boolean = True
            ' Editor mode adds the entity without saving; the classification item, link and
            ' source-link adds above always pass False.
            If saveType = SaveListItemType.Editor Then
                bSave = False
            End If
            NewEntity.Add(bSave, guNullList, saveType)

            Return NewEntity

        Catch ex As Exception
            ' Every failure is logged and rethrown wrapped, with the original as InnerException.
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, ex.Message)
            Throw New Exception("Error getting object map for project scope document", ex)
        End Try

    End Function

    ''' <summary>
    ''' Removes the current entity and commits the changes to database
    ''' </summary>
    ''' <param name="objEditorIDs">List of Guid values assigned to the TableEditorID column
    ''' of the affected data table</param>
    ''' <param name="isStructural">Flag to indicate if the deletion is structural</param>
    Public Overloads Sub Remove( _
        objEditorIDs As List(Of Guid),
        isStructural As Boolean,
        Optional hardRemove As Boolean = False,
        Optional removeFromCache As Boolean = False,
        Optional removePrimaryCI As Boolean = True)

        'Fetch the entity to be deleted
        Dim objEntity = Me.ParentSpec.CacheAccessor.Read(Of Entity).Where(Function(ent) ent.EntityKey = Me.EntityKey).FirstOrDefault
        ' An entity missing from the cache is skipped and nothing is removed.
        If Not objEntity Is Nothing Then
            'Delete the user defined External Documents
            Dim externalDocuments As List(Of ExternalDocument) = objEntity.GetExternalDocuments.ToList
            ' Each list is copied with ToList before the loop, so removals cannot change the
            ' collection being enumerated.
            For Each externalDocument As ExternalDocument In externalDocuments
                ' External documents and source links are always removed with True, True; only
                ' keywords and the entity itself follow hardRemove and removeFromCache.
                externalDocument.Remove(objEditorIDs, isStructural, True, True)
            Next

            'Delete the keywords
            Dim allKeywords As List(Of Keyword) = objEntity.GetAllKeywords.ToList
            For Each kywrd As Keyword In allKeywords
                kywrd.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)
            Next

            'Delete the source document links and their AIS references
            Dim linkedDocuments As List(Of SourceDocumentEntityLinkInfo) = objEntity.GetSourceDocumentLinks.ToList
            For Each sourceDocumentLink As SourceDocumentEntityLinkInfo In linkedDocuments
                sourceDocumentLink.Remove(objEditorIDs, isStructural, True, True)
            Next

            'Remove the CI/ECI reference
            Dim eciLinks As List(Of ClassificationItemEntityLinkInfo) = objEntity.PrimaryClassificationItem.GetEntityLinks.ToList
            ' Links to the primary item are removed before the entity, and the item itself only
            ' after it.
            For Each eciLink As ClassificationItemEntityLinkInfo In eciLinks
                eciLink.Remove(objEditorIDs, isStructural, True, True)
            Next
            ' Call the Entity Remove
            objEntity.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)
            ' The primary item is removed with False, False, and the delete notification carries
            ' the entity ID so the item is not shown again.
            If (removePrimaryCI) Then
                ' Remove primary CI
                objEntity.PrimaryClassificationItem.Remove(objEditorIDs, isStructural, False, False)
                ' Raise notification that we did remove the CI so it is not added back to the list of visible CI's
                RaiseDeleteNotification((New Guid() {objEntity.EntityID}).ToArray())
            End If
        End If
    End Sub

End Class
