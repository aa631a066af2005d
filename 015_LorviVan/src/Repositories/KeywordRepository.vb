Imports System.Data.Objects
Imports System.Data.Entity
Imports QUAVOVEXLogging
Imports LorviVan.Domain

Namespace Repositories
    ''' <summary>
    ''' This class groups all the keywords operations that are performed on the database.
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class KeywordRepository

#Region "Const"
        ''' <summary>
        ''' Every member is Shared. Each public method opens its own context, and writers hold the
        ''' ConnectionFactory write lock only around SaveChanges.
        ''' </summary>
        Public Const EmptyValueThreadName = "EmptyValues"
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' <para>Inserts an Keyword in the database with or without children.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objKeyword" type="LorviVan.Domain.Keyword">
        ''' <para>Keyword object to insert</para>
        ''' </param>
        ''' <remarks>
        ''' </remarks>
        Public Shared Sub AddKeyword(ByVal strConnectionUrl As String, ByVal objKeyword As Keyword)

            ' Inserts one keyword, with any children it carries, under the parents found by ID,
            ' then rebuilds its external document rows. Sibling sort orders are shifted in the
            ' same SaveChanges.
            Try
                'Create the EntityWithKeywords context  
                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Get parent Entity and parent Keyword
                    ' The Entity and Parent Keyword are stored before being re-attached to the Keyword prior to the insertion after which they are re-attached to the Keyword for update.
                    Dim objParentEntity As Entity = Nothing
                    Dim objParentKeyword As Keyword = Nothing

                    If objKeyword.Entity IsNot Nothing Then
                        ' The parent entity is re-read in this context, and First throws if its ID
                        ' is not in the database.
                        objParentEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objKeyword.Entity.EntityID)).First()

                        ' Parent Entity is attached to this instance of the DC

                        If objParentEntity.Keywords.IsLoaded = False Then

                            'Load the related Keywords in the newParentEntity object
                            objParentEntity.Keywords.Load()
                        End If

                        'Increase Keyword positions
                        For Each child As Keyword In objParentEntity.Keywords.OrderBy(Function(k) k.SortOrder)

                            ' The keyword being inserted is skipped so that its own requested
                            ' SortOrder is not shifted.
                            If child.KeywordID <> objKeyword.KeywordID Then

                                ' Siblings at or after the insertion point move down by one so
                                ' that the new SortOrder is free. For example, with existing
                                ' orders 1, 2 and 3 and a new keyword at 2, the old 2 and 3 become
                                ' 3 and 4. All keywords of the entity are shifted, whatever their
                                ' nesting level.
                                If child.SortOrder >= objKeyword.SortOrder Then
                                    child.SortOrder += 1
                                End If

                            End If

                        Next child

                    End If

                    ' Detach the parent Entity from the child Keyword
                    objKeyword.Entity = Nothing

                    If objKeyword.ParentKeyword IsNot Nothing Then
                        ' Get parent Keyword and attach to empty Keyword
                        objParentKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeyword.ParentKeyword.KeywordID)).First()

                        ' Parent Keyword is attached to this instance of the DC
                    End If

                    ' Detach the parent Keyword from the child Keyword in DC
                    objKeyword.ParentKeyword = Nothing

                    ' Add the Keyword to the database
                    objContext.AddToKeywords(objKeyword)

                    ' Re-attach the parent Entity to the child Keyword in DC
                    objKeyword.Entity = objParentEntity

                    ' The parents are set back only after AddToKeywords. They then refer to
                    ' instances tracked by this context, not to the caller's copies, which
                    ' AddObject would otherwise add to the context together with the keyword.
                    objKeyword.ParentKeyword = objParentKeyword

                    ' Updates the external documents references
                    UpdatedExternalDocuments(objContext, objKeyword)

                    ' The write lock is taken just before SaveChanges so that it is held only
                    ' while the database is written.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error adding keyword", ex)

                ' Lost-connection failures are rethrown as their own type so callers can treat
                ' them apart, with the original exception kept as the inner exception.
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Inserts the whole array with one SaveChanges. Unlike AddKeyword, sibling SortOrder
        ''' values are not shifted, so the caller supplies final orders. An empty array adds nothing
        ''' but still takes the write lock and saves.
        ''' </summary>
        Public Shared Sub AddRangeOfKeywords(ByVal strConnectionUrl As String, ByVal objKeywords As Keyword())

            Try
                'Create the EntityWithKeywords context  
                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Get parent Entity and parent Keyword
                    ' The Entity and Parent Keyword are stored before being re-attached to the Keyword prior to the insertion after which they are re-attached to the Keyword for update.
                    Dim objParentEntity As Entity = Nothing
                    Dim objParentKeyword As Keyword = Nothing

                    For Each objKeyword In objKeywords

                        Dim objEntity As Entity = Nothing
                        Dim objAttachedParentKeyword As Keyword = Nothing

                        ' Get parent Entity and attach to empty Keyword
                        If objKeyword.Entity IsNot Nothing Then

                            ' Only the most recently fetched entity is reused. Consecutive
                            ' keywords with the same parent share one lookup, so parents A, A, B,
                            ' A cost three queries.
                            If objParentEntity IsNot Nothing AndAlso objKeyword.Entity.EntityID = objParentEntity.EntityID Then
                                objEntity = objParentEntity
                            Else
                                objEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objKeyword.Entity.EntityID)).First()

                                objParentEntity = objEntity
                            End If

                            ' Parent Entity is attached to this instance of the DC

                        End If

                        ' Detach the parent Entity from the child Keyword
                        objKeyword.Entity = Nothing

                        ' Get parent Keyword and attach to empty Keyword
                        If objKeyword.ParentKeyword IsNot Nothing Then

                            ' Parent keywords must already be in the database. A parent that was
                            ' only added earlier in this same array is not found by this query and
                            ' First throws. Only the last fetched parent keyword is reused.
                            If objParentKeyword IsNot Nothing AndAlso objKeyword.ParentKeyword.KeywordID = objParentKeyword.KeywordID Then
                                objAttachedParentKeyword = objParentKeyword
                            Else
                                objAttachedParentKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeyword.ParentKeyword.KeywordID)).First()

                                objParentKeyword = objAttachedParentKeyword
                            End If

                            ' Parent Keyword is attached to this instance of the DC

                        End If

                        ' Detach the parent Keyword from the child Keyword in DC
                        objKeyword.ParentKeyword = Nothing

                        ' Add the Keyword to the database
                        objContext.AddToKeywords(objKeyword)

                        ' Re-attach the parent Entity to the child Keyword in DC
                        objKeyword.Entity = objEntity

                        objKeyword.ParentKeyword = objAttachedParentKeyword

                        ' Updates the external documents references
                        UpdatedExternalDocuments(objContext, objKeyword)

                    Next

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error adding keyword", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Sub

        ''' <summary>
        ''' <para>Removes an Keyword in the database.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objKeyword" type="Keyword">
        ''' <para>Keyword object to remove</para>
        ''' </param>
        ''' <remarks>
        ''' </remarks>
        Public Shared Sub RemoveKeyword(ByVal strConnectionUrl As String, ByVal objKeyword As Keyword)

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The keyword is re-read in this context. The caller's object only supplies
                    ' the ID, and First throws if the row is missing.
                    Dim objKeywordToDelete As Keyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeyword.KeywordID)).First()

                    UpdatedExternalDocuments(objContext, objKeywordToDelete, True)

                    ' Each relationship is loaded before it is cleared. This puts the existing
                    ' link into the context so that setting Nothing or calling Clear actually
                    ' removes it.
                    If objKeywordToDelete.EntityReference.IsLoaded = False Then

                        'Load the related Entities in the Keyword object
                        objKeywordToDelete.EntityReference.Load()

                    End If

                    objKeywordToDelete.Entity = Nothing

                    If objKeywordToDelete.ParentKeywordReference.IsLoaded = False Then

                        'Load the related Parent Keyword in the Keyword object
                        objKeywordToDelete.ParentKeywordReference.Load()

                    End If

                    objKeywordToDelete.ParentKeyword = Nothing

                    If objKeywordToDelete.ChildKeywords.IsLoaded = False Then

                        'Load the related Child Keyword in the Keyword object
                        objKeywordToDelete.ChildKeywords.Load()

                    End If

                    ' Clear unlinks the children from this keyword. DeleteObject is not called on
                    ' them here.
                    objKeywordToDelete.ChildKeywords.Clear()

                    If objKeywordToDelete.LinkKeywordToManufacturers.IsLoaded = False Then

                        'Load the related manufacturer links in the Keyword object
                        objKeywordToDelete.LinkKeywordToManufacturers.Load()

                    End If

                    objKeywordToDelete.LinkKeywordToManufacturers.Clear()

                    If objKeywordToDelete.LocalSuggestedValues.IsLoaded = False Then

                        'Load the related local suggested values in the Keyword object
                        objKeywordToDelete.LocalSuggestedValues.Load()

                    End If

                    objKeywordToDelete.LocalSuggestedValues.Clear()

                    If objKeywordToDelete.DrawingAndDocuments.IsLoaded = False Then

                        'Load the related drawings and documents in the Keyword object
                        objKeywordToDelete.DrawingAndDocuments.Load()

                    End If

                    objKeywordToDelete.DrawingAndDocuments.Clear()

                    'Delete validate history rejected no stage action associated with the deleted keyword
                    ValidateActionHelper.CurrentActionHelper.SuccessfullyUpdatedInDB = ValidateActionRepository.RejectAction(objContext, objKeyword.KeywordID, True, ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objContext), False, "")

                    ' Deletion happens only after every relationship above has been cleared, all
                    ' in the same SaveChanges.
                    objContext.DeleteObject(objKeywordToDelete)

                    objContext.SaveChanges(strConnectionUrl, True)

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error removing keyword", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Sub

        ''' <summary>
        ''' <para>Updates an Keyword in the database.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objKeyword" type="Keyword">
        ''' <para>Keyword object to update</para>
        ''' </param>
        ''' <remarks>
        ''' </remarks>
        Public Shared Sub UpdateKeyword(ByVal strConnectionUrl As String, ByVal objKeyword As Keyword, ByVal bScalarValuesOnly As Boolean, ByRef objPreviousValues As Hashtable, bIsParked As Boolean, ByRef bValidateActionParkStatusChanged As Boolean, lstVaidateGuidance As List(Of ValidateGuidance))
            ' Copies scalar values from the detached objKeyword onto the tracked row and
            ' optionally relinks the parents. It also updates park state and validate history and
            ' adds guidances, all in one SaveChanges. objPreviousValues gets the statuses as they
            ' were before the update.
            Try
                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Get the parent Keyword from the database prior to updating the database
                    Dim objKeywordID As Guid = objKeyword.KeywordID

                    Dim objKeywordFromDatabaseInContext = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).First

                    ' An excluded keyword reports -1 for all five statuses instead of its stored
                    ' values. Hashtable.Add throws if objPreviousValues already holds any of these
                    ' keys.
                    If objKeywordFromDatabaseInContext.Excluded = False Then
                        objPreviousValues.Add("Status01", objKeywordFromDatabaseInContext.Status01)
                        objPreviousValues.Add("Status02", objKeywordFromDatabaseInContext.Status02)
                        objPreviousValues.Add("Status03", objKeywordFromDatabaseInContext.Status03)
                        objPreviousValues.Add("Status04", objKeywordFromDatabaseInContext.Status04)
                        objPreviousValues.Add("Status05", objKeywordFromDatabaseInContext.Status05)

                    Else
                        objPreviousValues.Add("Status01", -1)
                        objPreviousValues.Add("Status02", -1)
                        objPreviousValues.Add("Status03", -1)
                        objPreviousValues.Add("Status04", -1)
                        objPreviousValues.Add("Status05", -1)
                    End If

                    'Update parent Entity LastModifiedDate and LastModifiedUserID
                    If objKeywordFromDatabaseInContext.EntityReference.IsLoaded = False Then
                        'Load the related Entities in the Keyword object
                        objKeywordFromDatabaseInContext.EntityReference.Load()
                    End If

                    objKeywordFromDatabaseInContext.Entity.LastModifiedDate = DateTime.Now
                    objKeywordFromDatabaseInContext.Entity.LastModifiedUserID = objKeywordFromDatabaseInContext.Entity.LastModifiedUserID

                    ' Set the entity key of the updated Keyword to the one that was retrieved from the database.
                    'This is needed because the Keyword from the web already contains the EK since it was serialized and passed back
                    'to the middle tier.  There should be a better way to do this but I know that changing it will 
                    'invalidate the timestamp so the update should fail. EF is to blame for this.
                    objKeyword.EntityKey = objKeywordFromDatabaseInContext.EntityKey

                    ' ApplyCurrentValues copies scalar properties onto the tracked entity with the
                    ' same key. Navigation properties are not copied, which is why Entity and
                    ' ParentKeyword are relinked explicitly below.
                    objContext.ApplyCurrentValues("Keywords", objKeyword)

                    ' Only update parent Entity and parent Keyword foreign keys if bScalarValuesOnly = False
                    If bScalarValuesOnly = False Then

                        ' Entity (One) to Keywords (Many) with Keyword being the dependent and thus containing the foreign key
                        If objKeyword.Entity IsNot Nothing Then

                            ' Get the related parent Entity
                            Dim objEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objKeyword.Entity.EntityID)).First()

                            ' Set the parent Entity to the child Keyword
                            objKeywordFromDatabaseInContext.Entity = objEntity

                        Else
                            ' Set the parent Entity to Nothing
                            objKeywordFromDatabaseInContext.Entity = Nothing

                        End If

                        ' Keyword (One) to Keywords (Many) with Keyword being the dependent and thus containing the foreign key
                        If objKeyword.ParentKeyword IsNot Nothing Then

                            ' Get the related Parent Keyword for the Action 
                            Dim objParentKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeyword.ParentKeyword.KeywordID)).First()

                            ' Set Parent Keyword to the child Keyword
                            objKeywordFromDatabaseInContext.ParentKeyword = objParentKeyword

                        Else
                            ' Set the parent Keyword to Nothing
                            objKeywordFromDatabaseInContext.ParentKeyword = Nothing

                        End If

                    End If

                    ' Updates the external documents references
                    UpdatedExternalDocuments(objContext, objKeyword)

                    'Update document related keywod links
                    DrawingAndDocumentRepository.UpdatedDocumentKeywordLinks(objContext, objKeyword.KeywordID)

                    'Update all future validate history rejected park status associated with the updated keyword
                    If bIsParked = True Then
                        ' bValidateActionParkStatusChanged reports to the caller whether parking
                        ' or unparking changed any action for this keyword.
                        bValidateActionParkStatusChanged = ValidateActionRepository.ParkItemActions(objContext, objKeywordID, ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objContext), True)
                    Else
                        bValidateActionParkStatusChanged = ValidateActionRepository.UnparkItemActions(objContext, objKeywordID, ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objContext), True)
                    End If

                    'Update validate action history if the updated keyword is part of it
                    With ValidateActionHelper.CurrentActionHelper

                        ' When the current action targets this keyword, its accept or reject is
                        ' recorded and its result is stored. Otherwise only an excluded keyword
                        ' gets a reject, and that call's result is not kept.
                        If .ItemID = objKeywordID Then
                            Dim objCurrentValidatePollingID = ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objContext)

                            If ValidateActionHelper.CurrentActionHelper.IsAccept Then
                                .SuccessfullyUpdatedInDB = ValidateActionRepository.AcceptAction(objContext, objKeywordID, .IsAcceptRejectChildren, objCurrentValidatePollingID, False, "")
                            ElseIf ValidateActionHelper.CurrentActionHelper.IsReject Then
                                .SuccessfullyUpdatedInDB = ValidateActionRepository.RejectAction(objContext, objKeywordID, .IsAcceptRejectChildren, objCurrentValidatePollingID, False, "")
                            End If
                        Else
                            'Create rejected action for excluded text property if the current action is not targeting it
                            If objKeyword.Excluded = True Then
                                Dim objCurrentValidatePollingID = ValidatePollingRepository.GetIncompleteValidatePollingIDOrEmpty(objContext)
                                ValidateActionRepository.RejectAction(objContext, objKeywordID, .IsAcceptRejectChildren, objCurrentValidatePollingID, False, "")
                            End If
                        End If
                    End With

                    ' Add all gudiances if any
                    For Each objVaidateGuidance In lstVaidateGuidance
                        ' Guidances go into the same context, so they are committed or lost
                        ' together with the keyword update.
                        ValidateGuidanceRepository.AddValidateGuidance(objContext, objVaidateGuidance, False, True)
                    Next

                    objContext.SaveChanges(strConnectionUrl, True)

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error updating property", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Sets all five statuses to intStatus on the keyword, its children and their children.
        ''' That covers three levels, the same depth GetKeywordLevel reports. Anything deeper is not
        ''' changed.
        ''' </summary>
        Public Shared Sub ParkAtAllStages(ByVal strConnectionUrl As String, ByVal objKeyword As Keyword, ByVal intStatus As Integer)

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Get the Keyword from the database prior to updating the database
                    Dim objKeywordToPark = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeyword.KeywordID)).Include("ChildKeywords").First

                    With objKeywordToPark

                        .Status01 = intStatus
                        .Status02 = intStatus
                        .Status03 = intStatus
                        .Status04 = intStatus
                        .Status05 = intStatus

                    End With

                    ' Include already fetched the children, so this load normally does nothing.
                    ' Grandchildren are loaded per child below.
                    If objKeywordToPark.ChildKeywords.IsLoaded = False Then
                        objKeywordToPark.ChildKeywords.Load()
                    End If


                    For Each objChild In objKeywordToPark.ChildKeywords

                        With objChild
                            .Status01 = intStatus
                            .Status02 = intStatus
                            .Status03 = intStatus
                            .Status04 = intStatus
                            .Status05 = intStatus
                        End With

                        If objChild.ChildKeywords.IsLoaded = False Then
                            objChild.ChildKeywords.Load()
                        End If

                        For Each objSub_Child In objChild.ChildKeywords

                            With objSub_Child
                                .Status01 = intStatus
                                .Status02 = intStatus
                                .Status03 = intStatus
                                .Status04 = intStatus
                                .Status05 = intStatus
                            End With

                        Next

                    Next

                    objContext.SaveChanges(strConnectionUrl, True)

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error removing keyword", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Updates the references between keywords and external documents.
        ''' </summary>
        ''' <param name="objContext">The context to affect</param>
        ''' <param name="objKeyword">The keyword to update</param>
        ''' <param name="bRemoveOnly">True to do deletions only.</param>
        ''' <remarks></remarks>
        Friend Shared Sub UpdatedExternalDocuments(ByVal objContext As emSpecification, ByVal objKeyword As Keyword, Optional ByVal bRemoveOnly As Boolean = False)
            ' Deletes every ExternalDocument whose referenceID is this keyword's ID, then rebuilds
            ' the rows from the EL elements in KeywordValue. Changes are only marked on objContext
            ' and the caller's SaveChanges commits them. Any error is logged and swallowed, so the
            ' caller still saves whatever was marked before the failure. A KeywordValue that is
            ' not XML makes XElement.Parse throw after the deletions were marked.
            Try
                ' referenceID is a string column, so the Guid is compared in its ToString form.
                Dim strKeywordID As String = objKeyword.KeywordID.ToString()

                ' Remove any references
                Dim lstDocs As ExternalDocument() = (From ed In objContext.ExternalDocuments Where ed.referenceID = strKeywordID).ToArray()

                ' Delete the existing references
                For Each objDoc As ExternalDocument In lstDocs
                    objContext.DeleteObject(objDoc)
                Next

                ' Exit if remove only is true.
                If bRemoveOnly Then
                    ' With bRemoveOnly the old rows are only marked deleted and nothing is
                    ' recreated. RemoveKeyword relies on this.
                    Return
                End If

                ' Get the value of the keyword, if any.
                If Not String.IsNullOrEmpty(objKeyword.KeywordValue) Then
                    ' This will be the reference value.
                    Dim objXDoc As XElement = XElement.Parse(objKeyword.KeywordValue)

                    ' Create all new links.
                    Dim lstnEvidenceRefs As XElement() = (From eRef In objXDoc...<EL> Select eRef).ToArray()

                    ' The "..." axis finds EL elements at any depth, and each one becomes one
                    ' ExternalDocument row. A missing Txt, Tpe or Tpe2 child yields Nothing. A
                    ' missing Src yields Nothing, which Convert.ToInt16 turns into 0.
                    For Each objnEvidenceRef As XElement In lstnEvidenceRefs
                        ' QUAVOVEXKeywordID must split into at least three non-empty parts on "_".
                        ' RemoveEmptyEntries drops empty parts, so "A__B" gives only two parts and
                        ' indexing part 2 throws. The Catch below then logs the error, leaving the
                        ' deletions marked and any earlier rows added. A fourth or later part is
                        ' ignored.
                        Dim arrstrNBSID As String() = objKeyword.QUAVOVEXKeywordID.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

                        ' Need to handle the reference here.
                        Dim objEdoc = ExternalDocument.CreateExternalDocument(Guid.NewGuid(), _
                                                                              strKeywordID, _
                                                                              objnEvidenceRef.@id, _
                                                                              objnEvidenceRef.<Txt>.Value, _
                                                                              Convert.ToInt16(objnEvidenceRef.<Src>.Value), _
                                                                              arrstrNBSID(0), _
                                                                              arrstrNBSID(1), _
                                                                              arrstrNBSID(2))

                        objEdoc.tpe = objnEvidenceRef.<Tpe>.Value
                        objEdoc.tpe2 = objnEvidenceRef.<Tpe2>.Value

                        ' Save the external document
                        objContext.ExternalDocuments.AddObject(objEdoc)
                    Next
                End If
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' <para>Returns a Keyword from the database matching the id passed in.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objID" type="Guid">
        ''' <para>Id of the Keyword to return</para>
        ''' </param>
        ''' <returns type="Keyword">
        ''' <para>Keyword object if found</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetKeywordByID(ByVal strConnectionUrl As String, ByVal objID As Guid, Optional bGetParentEntity As Boolean = False) As Keyword

            ' The keyword and its children are returned untracked, so changes to them go back
            ' through UpdateKeyword. First throws when the ID is missing.
            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objKeyword As Keyword
                    objKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objID)).
                                  Include("ChildKeywords").
                                  Execute(MergeOption.NoTracking).
                                  First

                    If bGetParentEntity Then
                        objKeyword.EntityReference.Load(MergeOption.NoTracking)
                    End If

                    Return objKeyword
                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting keyword by id", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function
        Public Shared Function GetKeywordsBySelectionModeMask(ByVal strConnectionUrl As String, ByVal intMask As Integer) As Keyword()
            Try
                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Execute materialises every keyword with its entity, and the mask is applied
                    ' in memory. A keyword matches only when all mask bits are set. For example,
                    ' SelectionMode 6 matches mask 2 because 6 And 2 = 2, but not mask 3 because 6
                    ' And 3 = 2. Mask 0 matches every keyword.
                    Dim lstkeyword = (From k In objContext.Keywords.
                                     Include("Entity.PrimaryClassificationItem").
                                     Execute(MergeOption.NoTracking)
                                     Where (k.SelectionMode And intMask) = intMask
                                     ).ToList

                    Return lstkeyword.ToArray

                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting keyword by selection mode mask", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' <para>Returns an Keyword from the database matching the id passed in.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="strQUAVOVEXKeywordID" type="String">
        ''' <para>Id of the Keyword to return</para>
        ''' </param>
        ''' <returns type="Keyword">
        ''' <para>Keyword object if found</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetKeywordByQUAVOVEXKeywordID(ByVal strConnectionUrl As String, ByVal objParentEntityID As Guid, ByVal strQUAVOVEXKeywordID As String) As Keyword

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objKeyword As Keyword
                    ' An empty parent ID searches all entities and returns the first match if the
                    ' ID occurs more than once. Nothing is returned when there is no match, unlike
                    ' GetKeywordByID, which throws.
                    If objParentEntityID = Guid.Empty Then
                        objKeyword = objContext.Keywords.Where("it.QUAVOVEXKeywordID = @id", New ObjectParameter("id", strQUAVOVEXKeywordID)).
                                     Include("ChildKeywords").
                                     Execute(MergeOption.NoTracking).
                                     FirstOrDefault

                    Else
                        objKeyword = objContext.Keywords.Where("it.Entity.EntityID = @parentEntityID and it.QUAVOVEXKeywordID = @id",
                                                               New ObjectParameter("parentEntityID", objParentEntityID),
                                                               New ObjectParameter("id", strQUAVOVEXKeywordID)).
                                     Include("ChildKeywords").
                                     Execute(MergeOption.NoTracking).
                                     FirstOrDefault

                    End If

                    Return objKeyword
                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting keyword by quavovex keyword id", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        ''' <summary>
        ''' <para>Returns the level of an Keyword from the database matching the guid passed in.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objKeywordID" type="Guid">
        ''' <para>Guid of the Keyword to return the level of.</para>
        ''' </param>
        ''' <returns type="Integer">
        ''' <para>Integer that represents the level of the Keyword</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetKeywordLevel(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid) As Integer

            ' Level 1 is top level. Only two parent steps are followed, so anything deeper still
            ' reports 3. An unknown ID returns 1.
            Dim intKeywordLevel As Integer = 1

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objKeyword As Keyword

                    objKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).
                                 Include("ParentKeyword").
                                 FirstOrDefault
                    If objKeyword IsNot Nothing Then
                        If objKeyword.ParentKeyword Is Nothing Then
                            intKeywordLevel = 1
                        Else
                            If objKeyword.ParentKeyword.ParentKeywordReference.IsLoaded = False Then
                                objKeyword.ParentKeyword.ParentKeywordReference.Load()
                            End If
                            If objKeyword.ParentKeyword.ParentKeyword Is Nothing Then
                                intKeywordLevel = 2
                            Else
                                intKeywordLevel = 3
                            End If

                        End If
                    End If

                    Return intKeywordLevel
                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting keyword by quavovex keyword id", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        ''' <summary>
        ''' <para>Creates a string for a unique Keyword name.</para>
        ''' </summary>
        ''' <param name="objParentKeyword" type="Keyword">
        ''' <para>Parent Keyword of the new clause item</para>
        ''' </param>
        ''' <param name="objParentEntity" type="Entity">
        ''' <para>Parent Entity of the clause to which the new clause item needs to be added</para>
        ''' </param>
        ''' <returns type="String">
        ''' <para>Unique Keyword name</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Private Shared Function GetUniqueNewKeywordName(ByVal objParentKeyword As Keyword, ByVal objParentEntity As Entity) As String
            ' The trailing space is part of the prefix, so "New clause item 3" matches it and "New
            ' clause items" does not.
            Dim strNewKeywordName = "New clause item "

            Try
                If objParentKeyword IsNot Nothing Then
                    ' The parent keyword's ChildKeywords and the entity's Keywords must already be
                    ' loaded. Only top-level keywords of the entity are compared.
                    strNewKeywordName &= GetUniqueKeywordNameSuffix(objParentKeyword.ChildKeywords.ToList, strNewKeywordName)
                ElseIf objParentEntity IsNot Nothing Then
                    strNewKeywordName &= GetUniqueKeywordNameSuffix((From k In objParentEntity.Keywords Where k.ParentKeyword Is Nothing).ToList, strNewKeywordName)
                End If

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)
                ' If the suffix cannot be worked out, 1 is used, even if a name ending in 1
                ' already exists.
                strNewKeywordName &= "1"

            End Try

            Return strNewKeywordName
        End Function

        ''' <summary>
        ''' <para>Creates a suffix to be used for the naming of a new unique Keyword</para>
        ''' </summary>
        ''' <param name="lstKeywords" type="List(Of Keyword)">
        ''' <para>List of child Keyword belonging to the parent Keyword. Can be child Keyword of another Keyword or child Keyword of an Entity</para>
        ''' </param>
        ''' <param name="strKeywordNamePrefix" type="String">
        ''' <para>Prefix of the Keyword name</para>
        ''' </param>
        ''' <returns type="String">
        ''' <para>Suffix of the Keyword name</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Private Shared Function GetUniqueKeywordNameSuffix(ByVal lstKeywords As List(Of Keyword), ByVal strKeywordNamePrefix As String) As String
            Dim intValue As Integer = 1
            Dim lstSuffixValues As New List(Of Integer)

            For Each objKeyword As Keyword In lstKeywords
                ' A null KeywordName makes StartsWith throw, and the caller falls back to "1".
                Dim strKeywordName As String = objKeyword.KeywordName

                If strKeywordName.StartsWith(strKeywordNamePrefix) Then
                    Dim varChunks() As String = strKeywordName.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim intSuffix As Integer

                    ' The last space-separated chunk must parse as an Integer. For example, "New
                    ' clause item 2", "New clause item 7" and "New clause item x" give 7, so "8"
                    ' is returned. Integer.MaxValue + 1 throws OverflowException, and the caller
                    ' then falls back to "1".
                    If Integer.TryParse(varChunks.Last(), intSuffix) Then
                        lstSuffixValues.Add(intSuffix)
                    End If
                End If
            Next

            If lstSuffixValues.Count > 0 Then
                intValue = lstSuffixValues.Max() + 1
            End If

            Return intValue.ToString
        End Function

        ''' <summary>
        '''  Gets all keywords with Empty values
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <returns type="Keyword()">
        ''' <para>An array of keywords</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetKeywordsWithEmptyValue(ByVal strConnectionUrl As String) As Keyword()
            Try
                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' This filter runs in the query. It keeps keywords that are not excluded and
                    ' not components, ordered by SortOrder across every entity in the database
                    ' rather than per entity.
                    Dim lstOrderedKeywords As List(Of Keyword) = (From k In objContext.Keywords
                                                                Where k IsNot Nothing AndAlso k.Excluded = False AndAlso (k.IsComponent Is Nothing OrElse k.IsComponent = False)
                                                                Select k
                                                                Order By k.SortOrder).ToList

                    ' The stage comes from the first Documents row. With no document, First throws
                    ' and the call fails with an LorviVanException.
                    Dim intStage = (From d In objContext.Documents).First.Stage

                    ' This filter runs in memory, one keyword at a time. Each keyword whose Entity
                    ' is not loaded costs a separate query. A keyword is kept when the helper
                    ' returns False.
                    Dim lstKeyWordWithFilterdEmptyValues = (From kw In lstOrderedKeywords
                                                            Where IgnoreFilteredKeywordsInReport(intStage, kw) = False).ToList

                    Return lstKeyWordWithFilterdEmptyValues.ToArray

                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error getting keywords with empty values " & ex.Message)

                Dim objException As New LorviVanException("Error getting keywords with empty values", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Checks wheather a keyword is excluded (Used as a criteria in a LINQ query)
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <param name="objKeyword"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function IsExcluded(ByVal objContext As emSpecification, ByVal objKeyword As Keyword) As Boolean

            If objKeyword.Excluded = True Then
                Return True
            End If

            Return False

        End Function


        ''' <summary>
        ''' Checks wheather a keyword has empty value (Used as a criteria in a LINQ query)
        ''' </summary>
        ''' <param name="intStage"></param>
        ''' <param name="objKeyword"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function IgnoreFilteredKeywordsInReport(ByVal intStage As Integer, ByVal objKeyword As Keyword) As Boolean
            ' Returns True to leave the keyword out of the empty-value list. Only stages 1 and 2
            ' are handled. At any other stage every keyword returns True, so the list comes back
            ' empty. Return Nothing in the Catch yields False for a Boolean, so a keyword that
            ' fails here stays in the list.
            Try

                If objKeyword.EntityReference.IsLoaded = False Then objKeyword.EntityReference.Load()

                Dim intKeywordStatus As Integer

                Select Case intStage
                    Case 1
                        ' Only a status of exactly 1 on the keyword, or else on its parent entity,
                        ' is copied into intKeywordStatus. Other non-zero values do not drop the
                        ' keyword. For example, with Status01 = 2 and Entity.Status01 = 0 at stage
                        ' 1, intKeywordStatus stays 0 and the keyword is kept.
                        If objKeyword.Status01 = 1 Then
                            intKeywordStatus = objKeyword.Status01
                        ElseIf objKeyword.Entity.Status01 = 1 Then
                            intKeywordStatus = objKeyword.Entity.Status01
                        End If
                    Case 2
                        If objKeyword.Status02 = 1 Then
                            intKeywordStatus = objKeyword.Status02
                        ElseIf objKeyword.Entity.Status02 = 1 Then
                            intKeywordStatus = objKeyword.Entity.Status02
                        End If
                    Case Else
                        Return True
                End Select

                If intKeywordStatus <> 0 Then
                    Return True
                End If

                If objKeyword.Entity.Excluded = True Then
                    Return True
                End If

                ' A null value counts as empty. An empty string reaches XElement.Parse and throws,
                ' which lands in the Catch and also keeps the keyword.
                If objKeyword.KeywordValue Is Nothing Then
                    Return False
                End If

                ' The value is XML, and .Value concatenates the text of all descendants. "<Txt />"
                ' and "<Txt>   </Txt>" both count as empty and keep the keyword in the list.
                If String.IsNullOrWhiteSpace(XElement.Parse(objKeyword.KeywordValue).Value) Then
                    Return False
                End If

                Return True
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error processing empty values for keyword " & objKeyword.CompilerID & ex.Message)
                Return Nothing

            End Try


        End Function

        ''' <summary>
        ''' Checks wheather a keyword has empty value (Used as a criteria in a LINQ query)
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <param name="objKeyword"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function IgnoreKeywordInReport(ByVal objContext As emSpecification, ByVal objKeyword As Keyword) As Boolean
            Try

                If objKeyword Is Nothing Then
                    Return True
                End If

                If objKeyword.Excluded = True Then
                    Return True
                End If

                Dim intKeywordStatus As Integer

                Select Case (From d In objContext.Documents).First().Stage
                    Case 1
                        intKeywordStatus = objKeyword.Status01
                    Case 2
                        intKeywordStatus = objKeyword.Status02
                    Case Else
                        Return True
                End Select

                If intKeywordStatus <> 0 Then
                    Return True
                End If

                If objKeyword.KeywordType = QUAVOVEXKeywordType.ReadOnly Then
                    Return True
                End If

                If objKeyword.IsComponent.GetValueOrDefault() Then
                    Return True
                End If

                If String.IsNullOrWhiteSpace(objKeyword.KeywordValue) Then
                    Return False
                End If

                If String.IsNullOrWhiteSpace(XElement.Parse(objKeyword.KeywordValue).Value) Then
                    Return False
                End If

                Return True
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error processing empty values for keyword " & objKeyword.CompilerID & ex.Message)
                Return Nothing

            End Try

        End Function

        ''' <summary>
        ''' <para>Checks out multiple universal keywords from the database. </para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="lstKeyword" type="List(Of Keyword)">
        ''' <para>Keywords to check out</para>
        ''' </param>
        ''' <returns type="List(Of Keyword)">
        ''' <para>A list of keywords</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function CheckoutKeywords(ByVal strConnectionUrl As String, ByVal lstKeyword As List(Of Keyword), ByVal strLoggedInUserID As String, ByVal strCurrentMachineName As String) As List(Of Keyword)
            ' Takes a re-entrant checkout on each keyword. A keyword held by another user or
            ' machine is left as it is. The caller's copy receives the current holder's values,
            ' and the same list instance is returned.
            Dim dteCurrentDate As DateTime
            Try
                If String.IsNullOrEmpty(strLoggedInUserID) Then
                    Throw New Exception("User ID is null")
                End If

                If String.IsNullOrEmpty(strCurrentMachineName) Then
                    Throw New Exception("Machine name is null")
                End If

                ' One timestamp is used for every keyword in the batch.
                dteCurrentDate = DateTime.Now()

                'Create the SqlCe context  
                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    Dim objKeywordFromDatabaseInContext As Keyword
                    For Each objKeyword As Keyword In lstKeyword

                        objKeywordFromDatabaseInContext = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeyword.KeywordID)).First

                        If objKeywordFromDatabaseInContext IsNot Nothing Then

                            ' A free keyword is taken with count 1. The same user on the same
                            ' machine adds one and refreshes the time, so a count of 2 becomes 3.
                            If String.IsNullOrEmpty(objKeywordFromDatabaseInContext.CheckedOutUserId) Then
                                objKeywordFromDatabaseInContext.CheckedOutUserId = strLoggedInUserID
                                objKeywordFromDatabaseInContext.CheckedOutTime = dteCurrentDate
                                objKeywordFromDatabaseInContext.CheckedOutMachine = strCurrentMachineName
                                objKeywordFromDatabaseInContext.CheckedOutLockCount = 1
                            ElseIf objKeywordFromDatabaseInContext.CheckedOutUserId = strLoggedInUserID And objKeywordFromDatabaseInContext.CheckedOutMachine = strCurrentMachineName Then
                                objKeywordFromDatabaseInContext.CheckedOutTime = dteCurrentDate
                                objKeywordFromDatabaseInContext.CheckedOutLockCount = objKeywordFromDatabaseInContext.CheckedOutLockCount.GetValueOrDefault() + 1
                            End If

                            objKeyword.CheckedOutUserId = objKeywordFromDatabaseInContext.CheckedOutUserId
                            objKeyword.CheckedOutTime = objKeywordFromDatabaseInContext.CheckedOutTime
                            objKeyword.CheckedOutMachine = objKeywordFromDatabaseInContext.CheckedOutMachine
                            objKeyword.CheckedOutLockCount = objKeywordFromDatabaseInContext.CheckedOutLockCount
                        End If

                    Next

                    objContext.SaveChanges(strConnectionUrl, True)

                End Using

                Return lstKeyword

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error checking out Keyword", ex)

                If objException.IsLostConnection = False Then
                    'Unable to check out the Keyword
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try

        End Function

        ''' <summary>
        ''' Releases the checkout of universal keywords in the database. 
        ''' </summary>
        ''' <param name="strConnectionUrl"></param>
        ''' <param name="strLoggedInUserID"></param>
        ''' <param name="strCurrentMachineName"></param>
        ''' <returns></returns>
        ''' <remarks>UnCheckout all locked keywords of logged in user</remarks>
        Public Shared Function UnCheckoutAllUniversalKeywords(ByVal strConnectionUrl As String, ByVal strLoggedInUserID As String, ByVal strCurrentMachineName As String) As List(Of Keyword)
            ' Each call releases one level of checkout on every keyword of type 1 held by this
            ' user and machine. For example, a count of 3 becomes 2 and the keyword stays held,
            ' while a count of 1 becomes 0 and the holder fields are cleared. A missing or zero
            ' count stays 0 and is cleared.
            Try
                If String.IsNullOrEmpty(strLoggedInUserID) Then
                    Throw New Exception("User ID is null")
                End If

                Dim dteCurrentDate As DateTime = DateTime.Now()

                'Create the SqlCe context  
                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    Dim objKeywords As IQueryable(Of Keyword) = (From k In objContext.Keywords
                                                            Where k.KeywordType = Keyword.eKeywordType.Text)

                    For Each objKeyword As Keyword In objKeywords

                        If objKeyword.CheckedOutUserId = strLoggedInUserID And objKeyword.CheckedOutMachine = strCurrentMachineName Then

                            Dim intCheckedOutCount As Integer = objKeyword.CheckedOutLockCount.GetValueOrDefault()

                            If intCheckedOutCount > 0 Then
                                intCheckedOutCount -= 1
                            End If

                            objKeyword.CheckedOutLockCount = intCheckedOutCount

                            If intCheckedOutCount = 0 Then
                                objKeyword.CheckedOutTime = Nothing
                                objKeyword.CheckedOutUserId = Nothing
                                objKeyword.CheckedOutMachine = Nothing
                            End If

                        End If

                    Next

                    objContext.SaveChanges(strConnectionUrl, True)

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error checking out Keyword " & ex.Message)

                Dim objException As New LorviVanException("Error checking out Keyword", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Checks if an Keyword can be moved using the Demote and Promote feature.
        ''' </summary>
        ''' <param name="strConnectionUrl"></param>
        ''' <param name="objKeywordID"></param>
        ''' <param name="bCanMoveUp"></param>
        ''' <param name="bCanMoveDown"></param>
        ''' <param name="bCanPromote"></param>
        ''' <param name="bCanDemote"></param>
        ''' <remarks></remarks>
        Public Shared Sub CanMoveKeyword(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid, ByRef bCanMoveUp As Boolean, ByRef bCanMoveDown As Boolean, ByRef bCanPromote As Boolean, ByRef bCanDemote As Boolean)

            ' Reports the four move options through the ByRef flags. Errors are logged and not
            ' rethrown, so the flags may keep the caller's values.
            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Get the Keyword
                    Dim objSelectedKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).
                                       Include("Entity").
                                       Include("ParentKeyword").
                                       Include("ChildKeywords").
                                       First

                    ' Get the parent Entity of the Keyword
                    Dim objEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objSelectedKeyword.Entity.EntityID)).
                                     Include("Keywords.ParentKeyword").
                                     Single

                    'Get the sorted list of Keywords
                    Dim lstKeywords = (From k In objEntity.Keywords Order By k.SortOrder).ToList

                    Dim objKeywordAtTheSameLevelBefore As Keyword = Nothing
                    Dim objKeywordAtTheSameLevelAfter As Keyword = Nothing

                    If objSelectedKeyword.ParentKeyword Is Nothing Then
                        ' Neighbours come from the whole entity list ordered by SortOrder, across
                        ' nesting levels, skipping excluded keywords.
                        objKeywordAtTheSameLevelBefore = (From k In lstKeywords
                                                        Where k.Excluded = False AndAlso k.SortOrder < objSelectedKeyword.SortOrder).
                                                        LastOrDefault()
                    Else
                        objKeywordAtTheSameLevelBefore = (From k In lstKeywords
                                    Where k.Excluded = False AndAlso k.SortOrder < objSelectedKeyword.SortOrder).
                                    LastOrDefault()
                    End If

                    If objSelectedKeyword.ParentKeyword Is Nothing Then
                        objKeywordAtTheSameLevelAfter = (From k In lstKeywords
                                                        Where k.Excluded = False AndAlso k.SortOrder > objSelectedKeyword.SortOrder).
                                                        FirstOrDefault
                    Else
                        objKeywordAtTheSameLevelAfter = (From k In lstKeywords
                                   Where k.Excluded = False AndAlso k.SortOrder > objSelectedKeyword.SortOrder).
                                   FirstOrDefault
                    End If

                    If objKeywordAtTheSameLevelBefore IsNot Nothing Then
                        bCanMoveUp = True
                    Else
                        bCanMoveUp = False
                    End If

                    If objKeywordAtTheSameLevelAfter IsNot Nothing Then
                        bCanMoveDown = True
                    Else
                        bCanMoveDown = False
                    End If

                    If objSelectedKeyword.ParentKeyword IsNot Nothing Then
                        'Reload parent keyword
                        Dim objParentKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objSelectedKeyword.ParentKeyword.KeywordID)).
                                                Include("Entity").
                                                Include("ParentKeyword").
                                                Include("ChildKeywords").
                                                First

                        Dim strSelectedKeywordName = objSelectedKeyword.KeywordName

                        'Figure out the the Keyword can be promoted
                        If objParentKeyword.ParentKeyword IsNot Nothing Then
                            ' Promotion is refused when the target sibling set already holds this
                            ' name. Moving to top level also needs the keyword's value to be empty
                            ' or exactly "<Txt />".
                            bCanPromote = Not KeywordCollectionContainsName(objParentKeyword.ParentKeyword.ChildKeywords.ToList, strSelectedKeywordName)
                        ElseIf String.IsNullOrEmpty(objSelectedKeyword.KeywordValue) Or objSelectedKeyword.KeywordValue = "<Txt />" Then

                            bCanPromote = Not KeywordCollectionContainsName((From k In objParentKeyword.Entity.Keywords Where (k.ParentKeyword Is Nothing)).ToList, strSelectedKeywordName)
                        Else
                            bCanPromote = False
                        End If

                    Else
                        bCanPromote = False
                    End If

                    'A keyword can only be demoted if it has siblings above
                    If objKeywordAtTheSameLevelBefore IsNot Nothing Then
                        ' A top-level keyword can be demoted only under a top-level neighbour
                        ' whose value is empty or "<Txt />" and which is not ReadOnly.
                        If objSelectedKeyword.ParentKeyword Is Nothing AndAlso objKeywordAtTheSameLevelBefore.ParentKeyword Is Nothing Then
                            If String.IsNullOrEmpty(objKeywordAtTheSameLevelBefore.KeywordValue) Or objKeywordAtTheSameLevelBefore.KeywordValue = "<Txt />" Then
                                If objKeywordAtTheSameLevelBefore.KeywordType <> QUAVOVEXKeywordType.ReadOnly Then
                                    bCanDemote = True
                                Else
                                    bCanDemote = False
                                End If
                                Exit Sub
                            Else
                                bCanDemote = False
                            End If
                        Else

                            'Can't demote anything we are not allowed to
                            If objSelectedKeyword.ParentKeyword IsNot Nothing AndAlso objSelectedKeyword.ParentKeyword.ParentKeyword IsNot Nothing Then
                                ' A keyword already at level 3 cannot go deeper.
                                bCanDemote = False
                                Exit Sub
                            Else
                                If objSelectedKeyword.ParentKeyword IsNot Nothing AndAlso objKeywordAtTheSameLevelBefore.ParentKeyword IsNot Nothing Then

                                    Dim strKeywordName = objSelectedKeyword.KeywordName

                                    ' Name clashes are checked against the keyword's own children,
                                    ' and then against the new parent's children when the parent
                                    ' would change.
                                    bCanDemote = Not KeywordCollectionContainsName(objSelectedKeyword.ChildKeywords.ToList(), strKeywordName)

                                    If bCanDemote Then
                                        Dim objParentKeywordOfKeywordBefore = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordAtTheSameLevelBefore.ParentKeyword.KeywordID)).
                                                Include("Entity").
                                                Include("ParentKeyword").
                                                Include("ChildKeywords").
                                                First
                                        If objSelectedKeyword.ParentKeyword.KeywordID <> objParentKeywordOfKeywordBefore.KeywordID Then
                                            bCanDemote = Not KeywordCollectionContainsName(objParentKeywordOfKeywordBefore.ChildKeywords.ToList(), strKeywordName)
                                        End If
                                        Exit Sub
                                    End If
                                Else
                                    bCanDemote = False
                                End If
                            End If
                        End If
                    Else
                        bCanDemote = False
                    End If
                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

            End Try

        End Sub

        ''' <summary>
        ''' Finds out if a keyword collection contains an keyword with the specified name
        ''' </summary>
        ''' <param name="lstKeywords"></param>
        ''' <param name="strKeywordName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function KeywordCollectionContainsName(ByVal lstKeywords As List(Of Domain.Keyword), ByVal strKeywordName As String) As Boolean

            For Each objKeyword In lstKeywords

                If objKeyword.KeywordName = strKeywordName Then
                    'Abort if there is a name clash
                    Return True
                End If

            Next

            Return False

        End Function


        ''' <summary>
        ''' Either promotes or demotes an Keyword using the Demote and Promote feature.
        ''' </summary>
        ''' <param name="strConnectionUrl"></param>
        ''' <param name="objKeywordID"></param>
        ''' <param name="bDemote"></param>
        ''' <param name="objInfo"></param>
        ''' <remarks></remarks>
        Public Shared Sub PromoteDemoteKeyword(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid, ByVal bDemote As Boolean, ByRef objInfo As Hashtable, lstVaidateGuidance As List(Of ValidateGuidance))

            ' Moves the keyword one level in or out and reports the resulting bullet levels
            ' through objInfo. objInfo receives "KeywordID", "BulletLevel" and "ChildKeywords", an
            ' array of Hashtables each holding "ChildKeywordID" and "ChildBulletLevel".
            ' Hashtable.Add throws if objInfo already holds these keys. A promote needs the
            ' selected keyword to have a parent, because it is moved to
            ' ParentKeyword.ParentKeyword. CanMoveKeyword reports bCanPromote as False for
            ' top-level keywords.
            Dim lstChildKeyword As New List(Of Hashtable)
            Dim intBulletLevel As Integer

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Get the Keyword
                    Dim objSelectedKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).
                                       Include("Entity").
                                       Include("ParentKeyword").
                                       First

                    ' Get the parent Entity of the Keyword
                    Dim objEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objSelectedKeyword.Entity.EntityID)).
                                     Include("Keywords.ParentKeyword").
                                     Single

                    'Get the sorted list of Keywords
                    Dim lstKeywords = (From k In objEntity.Keywords Order By k.SortOrder).ToList

                    If bDemote = True Then
                        'Demote
                        Dim objKeywordAtTheSameLevelBefore As Keyword = Nothing

                        ' The demote target is the nearest earlier sibling that is not excluded
                        ' and shares the same parent, or that is also top level. Keywords at other
                        ' nesting levels are never chosen.
                        If objSelectedKeyword.ParentKeyword Is Nothing Then
                            objKeywordAtTheSameLevelBefore = (From k In lstKeywords
                                                                    Where k.Excluded = False AndAlso k.ParentKeyword Is Nothing AndAlso k.SortOrder < objSelectedKeyword.SortOrder).
                                                                    LastOrDefault()
                        Else
                            objKeywordAtTheSameLevelBefore = (From k In lstKeywords
                                        Where k.Excluded = False AndAlso k.ParentKeyword IsNot Nothing AndAlso objSelectedKeyword.ParentKeyword IsNot Nothing AndAlso k.ParentKeyword.KeywordID = objSelectedKeyword.ParentKeyword.KeywordID AndAlso k.SortOrder < objSelectedKeyword.SortOrder).
                                        LastOrDefault()

                        End If
                        ' When there is no earlier sibling, the hierarchy is left unchanged.
                        ' Guidances are still saved and the current levels are still reported.
                        If objKeywordAtTheSameLevelBefore IsNot Nothing Then

                            'Change the parent keyword of selected keyword only
                            objSelectedKeyword.ParentKeyword = objKeywordAtTheSameLevelBefore

                            'Load child keywords of the selected keyword
                            If objSelectedKeyword.ChildKeywords.IsLoaded = False Then
                                objSelectedKeyword.ChildKeywords.Load()
                            End If

                            If objSelectedKeyword.ChildKeywords.Any = True Then

                                For Each objKeyword In objSelectedKeyword.ChildKeywords.ToArray()
                                    ' The selected keyword's own children move up to sit beside it
                                    ' under the new parent. Only the selected keyword goes one
                                    ' level deeper. For example, with top-level A and B, where B
                                    ' has children b1 and b2, demoting B puts B, b1 and b2 all
                                    ' under A at level 2.
                                    objKeyword.ParentKeyword = objSelectedKeyword.ParentKeyword

                                    'Build xml data node for the demoted keyword child keyword
                                    Dim lstChildDemoteInfo As New Hashtable

                                    Dim bulletLevel As Integer = 1

                                    If objKeyword.ParentKeywordReference.IsLoaded = False Then
                                        objKeyword.ParentKeywordReference.Load()
                                    End If

                                    If objKeyword.ChildKeywords.IsLoaded = False Then
                                        objKeyword.ChildKeywords.Load()
                                    End If

                                    If objKeyword.ParentKeyword IsNot Nothing AndAlso objKeyword.ParentKeyword.ParentKeyword IsNot Nothing Then

                                        bulletLevel = 3

                                    ElseIf objKeyword.ParentKeyword IsNot Nothing Then

                                        bulletLevel = 2

                                    Else

                                        bulletLevel = 1

                                    End If

                                    lstChildDemoteInfo.Add("ChildKeywordID", objKeyword.KeywordID)
                                    lstChildDemoteInfo.Add("ChildBulletLevel", bulletLevel)

                                    lstChildKeyword.Add(lstChildDemoteInfo)
                                Next
                            End If
                        End If
                    Else

                        'Promote

                        ' Get parent of the selected keyword

                        Dim objSelectedKeywordParent = objSelectedKeyword.ParentKeyword


                        'Load child keywords of the selected keyword
                        If objSelectedKeyword.ChildKeywords.IsLoaded = False Then
                            objSelectedKeyword.ChildKeywords.Load()
                        End If

                        ' Load all child keywords of the parent needed for validations
                        Dim objChildKeywords() As Keyword = objSelectedKeyword.ChildKeywords.ToArray()

                        ' Validate promote
                        If objSelectedKeywordParent IsNot Nothing Then

                            ' Load the parent keywords children
                            If objSelectedKeywordParent.ChildKeywords.IsLoaded = False Then objSelectedKeywordParent.ChildKeywords.Load()

                            ' Get children after the selected keyword but prior to the parent
                            Dim bIsSelectedKeywordFound = False

                            ' Promotion keeps the visible order by re-parenting. Every sibling
                            ' that follows the selected keyword under the same parent becomes a
                            ' child of the selected keyword. For example, if P has children c1,
                            ' c2, c3 and c4 and c2 is promoted, c2 moves to P's level and c3 and
                            ' c4 become children of c2, while c1 stays under P.
                            For Each keyword As Keyword In objSelectedKeywordParent.ChildKeywords.OrderBy(Function(c) c.SortOrder).ToArray()

                                ' Skip everything until the selected keyword
                                If bIsSelectedKeywordFound = False AndAlso keyword Is objSelectedKeyword Then
                                    ' Comparing with Is works because every keyword here is
                                    ' materialised by this one context, so each row maps to a
                                    ' single instance.
                                    bIsSelectedKeywordFound = True
                                End If

                                If bIsSelectedKeywordFound = True AndAlso keyword IsNot objSelectedKeyword Then

                                    keyword.ParentKeyword = objSelectedKeyword

                                    'Build xml data node for the promoted keyword child keyword
                                    Dim lstChildPromoteInfo As New Hashtable

                                    Dim bulletLevel As Integer = 1

                                    If keyword.ParentKeywordReference.IsLoaded = False Then
                                        keyword.ParentKeywordReference.Load()
                                    End If

                                    If keyword.ChildKeywords.IsLoaded = False Then
                                        keyword.ChildKeywords.Load()
                                    End If

                                    ' The level is read from the selected keyword's parent before
                                    ' the selected keyword is moved. The old parent's depth plus
                                    ' one equals the depth these siblings end up at. If P is top
                                    ' level the result is 2, and if P sits under another keyword
                                    ' the result is 3.
                                    If objSelectedKeyword.ParentKeyword IsNot Nothing AndAlso objSelectedKeyword.ParentKeyword.ParentKeyword IsNot Nothing Then

                                        bulletLevel = 3

                                    ElseIf objSelectedKeyword.ParentKeyword IsNot Nothing Then

                                        bulletLevel = 2

                                    Else

                                        bulletLevel = 1

                                    End If

                                    lstChildPromoteInfo.Add("ChildKeywordID", keyword.KeywordID)
                                    lstChildPromoteInfo.Add("ChildBulletLevel", bulletLevel)

                                    lstChildKeyword.Add(lstChildPromoteInfo)
                                End If
                            Next
                        End If
                        'Promote child keywords at the same level as the selected keyword
                        objSelectedKeyword.ParentKeyword = objSelectedKeyword.ParentKeyword.ParentKeyword

                        For Each objKeyword In objChildKeywords
                            'Build xml data node for the promoted keyword child keyword
                            Dim lstChildPromoteInfo As New Hashtable

                            Dim bulletLevel As Integer = 1

                            If objKeyword.ParentKeywordReference.IsLoaded = False Then
                                objKeyword.ParentKeywordReference.Load()
                            End If

                            ' The grandparent reference is loaded so that the level-3 case below
                            ' can be detected on items whose parent chain was not yet in memory.
                            If objKeyword.ParentKeyword IsNot Nothing AndAlso objKeyword.ParentKeyword.ParentKeywordReference.IsLoaded = False Then
                                objKeyword.ParentKeyword.ParentKeywordReference.Load()
                            End If

                            If objKeyword.ParentKeyword IsNot Nothing AndAlso objKeyword.ParentKeyword.ParentKeyword IsNot Nothing Then

                                bulletLevel = 3

                            ElseIf objKeyword.ParentKeyword IsNot Nothing Then

                                bulletLevel = 2

                            Else

                                bulletLevel = 1

                            End If

                            lstChildPromoteInfo.Add("ChildKeywordID", objKeyword.KeywordID)
                            lstChildPromoteInfo.Add("ChildBulletLevel", bulletLevel)

                            lstChildKeyword.Add(lstChildPromoteInfo)
                        Next

                    End If

                    ' Add all gudiances if any
                    For Each objVaidateGuidance In lstVaidateGuidance
                        ValidateGuidanceRepository.AddValidateGuidance(objContext, objVaidateGuidance, False, True)
                    Next

                    ' Guidances and hierarchy changes are saved in one SaveChanges. The bullet
                    ' levels below are then read from the in-memory objects.
                    objContext.SaveChanges(strConnectionUrl, True)

                    ' The rule here is that when a keyword is promoted or demoted, indent all the child properties 
                    ' contained below the selected keyword.  Other processing to extend to bullets that originally
                    ' existed in a child keyword that followed the one being demoted.
                    intBulletLevel = 1

                    If objSelectedKeyword.ParentKeywordReference.IsLoaded = False Then
                        objSelectedKeyword.ParentKeywordReference.Load()
                    End If

                    ' Levels are capped at 3. The parent chain is only followed two steps up.
                    If objSelectedKeyword.ParentKeyword IsNot Nothing AndAlso objSelectedKeyword.ParentKeyword.ParentKeyword IsNot Nothing Then

                        intBulletLevel = 3

                    ElseIf objSelectedKeyword.ParentKeyword IsNot Nothing Then

                        intBulletLevel = 2

                    Else

                        intBulletLevel = 1

                    End If

                    objInfo.Add("KeywordID", objSelectedKeyword.KeywordID)
                    objInfo.Add("BulletLevel", intBulletLevel)
                    objInfo.Add("ChildKeywords", lstChildKeyword.ToArray)

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error demoting Keyword", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Returns the nearest earlier non-excluded sibling under the same parent. LastOrDefault
        ''' gives the default Guid when there is none, and First throws for an unknown ID.
        ''' </summary>
        Public Shared Function GetPreviousKeywordID(strConnectionUrl As String, objKeywordID As Guid) As Guid
            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Get the Keyword
                    Dim objSelectedKeyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).
                                       Include("Entity").
                                       Include("ParentKeyword").
                                       First

                    ' Get the parent Entity of the Keyword
                    Dim objEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objSelectedKeyword.Entity.EntityID)).
                                     Include("Keywords.ParentKeyword").
                                     Single

                    'Get the sorted list of Keywords
                    Dim lstKeywords = (From k In objEntity.Keywords Order By k.SortOrder).ToList

                    Dim objPreviousKeywordID = New Guid()

                    'Get the previous keyword of the selected keyword
                    If objSelectedKeyword.ParentKeyword Is Nothing Then
                        objPreviousKeywordID = (From k In lstKeywords
                                                Where k.Excluded = False AndAlso k.ParentKeyword Is Nothing AndAlso k.SortOrder < objSelectedKeyword.SortOrder
                                                Select k.KeywordID).
                                                LastOrDefault()
                    Else
                        objPreviousKeywordID = (From k In lstKeywords
                                                Where k.Excluded = False AndAlso k.ParentKeyword IsNot Nothing AndAlso objSelectedKeyword.ParentKeyword IsNot Nothing AndAlso k.ParentKeyword.KeywordID = objSelectedKeyword.ParentKeyword.KeywordID AndAlso k.SortOrder < objSelectedKeyword.SortOrder
                                                Select k.KeywordID).
                                                LastOrDefault()
                    End If

                    Return objPreviousKeywordID

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting previous Keyword id", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        ''' <summary>
        ''' <para>Returns a IQueryable(Of Keyword) from the database matching the parent entityId passed in including child keywords.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objParentEntityID" type="Guid">
        ''' <para>Id of the parent Entity</para>
        ''' </param>
        ''' <returns type="System.Collections.Generic.List(Of Keyword)">
        ''' <para>IQueryable(Of Keyword) for the matching parent Entity</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetChildKeywordsForParentEntityID(ByVal strConnectionUrl As String, ByVal objParentEntityID As Guid) As List(Of Keyword)

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Setting MergeOption on the set makes this query untracked. The result is a
                    ' flat list of every level, ordered by SortOrder, with ParentKeyword and
                    ' Entity loaded.
                    objContext.Keywords.MergeOption = Global.System.Data.Objects.MergeOption.NoTracking


                    Return (From k In objContext.Keywords.Include("ParentKeyword").Include("Entity")
                                 Where k.Entity.EntityID = objParentEntityID
                                 Order By k.SortOrder).ToList

                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting list of properties for entity", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        '''<summary>
        ''' <para>Returns child keywords for a parent keyword ID matching the parent keyword ID passed in.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objParentKeywordID" type="Guid">
        ''' <para>ID of the parent keyword ID</para>
        ''' </param>
        ''' <returns type="LorviVan.Domain.Keyword">
        ''' <para>Keyword object</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetChildKeywordsForParentKeywordID(ByVal strConnectionUrl As String, ByVal objParentKeywordID As Guid) As List(Of Keyword)

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loads three levels below the parent while keeping everything untracked. Only
                    ' the top list is sorted, and nested collections keep load order.
                    Dim objParentKeyword As Keyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objParentKeywordID)).
                                                     Include("ChildKeywords").
                                                     Execute(MergeOption.NoTracking).
                                                     First
                    If objParentKeyword.ChildKeywords.IsLoaded = False Then
                        objParentKeyword.ChildKeywords.Load(MergeOption.NoTracking)
                    End If

                    Dim lstChildKeyword As List(Of Domain.Keyword) = objParentKeyword.ChildKeywords.OrderBy(Function(k) k.SortOrder).ToList

                    ' Loading Child keywords of child keywords
                    For Each child As Keyword In lstChildKeyword
                        If child.ChildKeywords.IsLoaded = False Then
                            child.ChildKeywords.Load(MergeOption.NoTracking)
                        End If
                        For Each grandchild As Keyword In child.ChildKeywords
                            If grandchild.ChildKeywords.IsLoaded = False Then
                                grandchild.ChildKeywords.Load(MergeOption.NoTracking)
                            End If
                        Next
                    Next
                    Return lstChildKeyword
                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting list of child keywords for parent keyword", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        '''<summary>
        ''' <para>Returns parent keyword for child keyword ID matching the keyword passed in.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objKeywordID" type="Guid">
        ''' <para>ID of the child keyword ID</para>
        ''' </param>
        ''' <returns type="LorviVan.Domain.Keyword">
        ''' <para>Keyword object</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetParentKeywordForChildKeywordID(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid) As Keyword

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objChildKeyword As Keyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).
                                                     Include("ParentKeyword").
                                                     Execute(MergeOption.NoTracking).
                                                     First

                    ' Nothing is returned for a top-level keyword, while First throws for an
                    ' unknown ID.
                    Return objChildKeyword.ParentKeyword
                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting parent keyword for child keyword", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        '''<summary>
        ''' <para>Returns the keywords for a DocumentID.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objDocumentID" type="Guid">
        ''' <para>ID of the report</para>
        ''' </param>
        ''' <returns type="System.Collections.Generic.List(Of Keyword)">
        ''' <para>List of Keyword objects</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetKeywordsForDocumentID(ByVal strConnectionUrl As String, ByVal objDocumentID As Guid) As List(Of Keyword)

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    'get keywords
                    Dim objDocument As DrawingAndDocument = objContext.DrawingAndDocuments.Where("it.DocumentID = @id", New ObjectParameter("id", objDocumentID)).
                                                        Include("Keywords").
                                                        Execute(MergeOption.NoTracking).
                                                        First

                    Return objDocument.Keywords.ToList()

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting report by parent entity id", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        '''<summary>
        ''' <para>Returns the keywords for Provisional Sum ID.</para>
        ''' </summary>
        ''' <param name="strConnectionUrl" type="String">
        ''' <para>Connection string to SQL EmbeddedServices</para>
        ''' </param>
        ''' <param name="objProvisionalSumID" type="Guid">
        ''' <para>ID of the report</para>
        ''' </param>
        ''' <returns type="System.Collections.Generic.List(Of Keyword)">
        ''' <para>List of Keyword objects</para>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetKeywordsForProvisionalSumID(ByVal strConnectionUrl As String, ByVal objProvisionalSumID As Guid) As List(Of Keyword)

            Try

                Using objContext = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    'get keywords
                    Dim objProvisionalSum As ProvisionalSum = objContext.ProvisionalSums.Where("it.ProvisionalSumID = @id", New ObjectParameter("id", objProvisionalSumID)).
                                                               Include("Keywords").
                                                               First

                    Return objProvisionalSum.Keywords.ToList()

                End Using

            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error receiving notification " & ex.Message)

                Dim objException As New LorviVanException("Error getting report by parent entity id", ex)

                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If

            End Try

        End Function

        ''' <summary>
        ''' Updates the LastValidatedDate of a keyword
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <param name="objKeywordID"></param>
        ''' <param name="dteLastValidatedDate"></param>
        ''' <remarks></remarks>
        Public Shared Sub UpdateLastValidatedDate(ByVal objContext As emSpecification, ByVal objKeywordID As Guid, ByVal dteLastValidatedDate As Date)

            ' Works inside the caller's context and transaction, and the caller saves.
            ' PreserveChanges keeps any pending edits on an already tracked keyword instead of
            ' overwriting them with database values.
            Try
                Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Updating last validated against QUAVOVEX or OM date for """ & objKeywordID.ToString)
                'Get the property from this context
                Dim objKeywordInDatabase = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).Execute(Global.System.Data.Objects.MergeOption.PreserveChanges).First()
                If objKeywordInDatabase IsNot Nothing Then
                    With objKeywordInDatabase
                        .LastQUAVOVEXValidatedDate = dteLastValidatedDate
                        ' LastOMValidatedDate follows only when OfficeMasterID is null or holds
                        ' Guid.Empty. Otherwise only the QUAVOVEX date changes.
                        If .OfficeMasterID.GetValueOrDefault() = Nothing Or .OfficeMasterID.GetValueOrDefault() = Guid.Empty Then
                            .LastOMValidatedDate = dteLastValidatedDate
                        End If
                    End With

                    objContext.ApplyCurrentValues("Keywords", objKeywordInDatabase)

                    'No need to save the change here.  The change is part of active transaction
                End If
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Exception, "Error UpdateLastValidatedDate " & ex.Message)
                Dim objException As New LorviVanException("Error UpdateLastValidatedDate", ex)
                If objException.IsLostConnection = False Then
                    Throw objException
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

#End Region

    End Class
End Namespace
