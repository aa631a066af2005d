Imports QUAVOVEXLogging
Imports System.Data.Objects
Imports System.Text.RegularExpressions


Namespace Repositories
    ''' <summary>
    ''' Every member is Shared, so the class is used through its name and never instantiated. Each
    ''' overload that takes a connection URL opens and disposes its own context. Each overload that
    ''' takes a context leaves the context's lifetime to the caller. Failures are logged and
    ''' rethrown as LorviVanException with the original exception as the inner exception.
    ''' </summary>
    Public MustInherit Class ClassificationItemRepository

#Region "Add methods"

        ''' <summary>
        ''' Adds a classification item to an classification
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for saving the object</param>
        ''' <param name="objClassificationItem">The classification item to add</param>
        ''' <remarks>Does not check for duplicates; does not save classification item if classification item with same notation already exists</remarks>
        Public Shared Sub AddClassificationItem(ByVal strConnectionUrl As String, _
                                                ByVal objClassificationItem As Domain.ClassificationItem)

            Try
                ' A null objClassificationItem makes this throw, and it is reported as an add
                ' failure.
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objClassification As Domain.Classification = Nothing
                    Dim objParentClassificationItem As Domain.ClassificationItem = Nothing

                    If Not String.IsNullOrEmpty(objClassificationItem.Notation) Then
                        ' LIKE is used without an added wildcard, so this acts as an exact match
                        ' unless the notation itself contains % or _. Those characters are passed
                        ' through as wildcards.
                        If objContext.ClassificationItems.Where("it.Notation LIKE @notation", _
                                                                New ObjectParameter("notation", objClassificationItem.Notation)).Any Then Exit Sub
                    End If

                    If Not objClassificationItem.Classification Is Nothing Then
                        ' First throws if the referenced Classification is not in the database.
                        ' The whole add then fails.
                        objClassification = objContext.Classifications.Where("it.ClassificationID = @id", _
                                                                                      New ObjectParameter("id", objClassificationItem.Classification.ClassificationID)).First
                    End If

                    ' Adding an object to the context also adds every detached object it
                    ' references, so the Classification and parent brought in by the caller would
                    ' be inserted as new rows. The references are cleared before the add and
                    ' replaced afterwards by the instances this context loaded.
                    objClassificationItem.Classification = Nothing

                    If Not objClassificationItem.ParentClassificationItem Is Nothing Then
                        objParentClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                                                                                           New ObjectParameter("id", objClassificationItem.ParentClassificationItem.ClassificationItemID)).First
                    End If

                    objClassificationItem.ParentClassificationItem = Nothing

                    ' At this point the item has no references, so only the item itself enters the
                    ' context as Added.
                    objContext.AddToClassificationItems(objClassificationItem)

                    ' Either value may be Nothing when the caller gave no Classification or
                    ' parent. In that case the new row is saved without that link.
                    objClassificationItem.Classification = objClassification
                    objClassificationItem.ParentClassificationItem = objParentClassificationItem

                    ' The write lock is taken only right before SaveChanges. All the queries above
                    ' run without holding it.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error adding classification item", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Adds an array of classification items to a list
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for saving the object</param>
        ''' <param name="objClassificationItems">The array of classification items to add</param>
        ''' <remarks>Does not check for duplicates; does not save classification item if classification item with same notation already exists</remarks>
        Public Shared Sub AddRangeOfClassificationItems(ByVal strConnectionUrl As String, _
                                                        ByVal objClassificationItems() As Domain.ClassificationItem)

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    For Each objClassificationItem As Domain.ClassificationItem In objClassificationItems
                        Dim objClassification As Domain.Classification = Nothing
                        Dim objParentClassificationItem As Domain.ClassificationItem = Nothing

                        If Not String.IsNullOrEmpty(objClassificationItem.Notation) Then
                            ' The count queries the database only. Items added earlier in this
                            ' same loop are not saved yet, so they are not seen here.
                            Dim intCount As Integer = _
                                objContext.ClassificationItems.Where("it.Notation LIKE @notation", _
                                                                     New ObjectParameter("notation", objClassificationItem.Notation)).Count
                            ' An item whose notation already exists is skipped silently. The rest
                            ' of the array is still added and saved.
                            If intCount > 0 Then Continue For
                        End If

                        ' The caller's references are replaced by instances this context tracks
                        ' before the add. Adding the item then attaches the existing rows instead
                        ' of inserting copies of them.
                        If Not objClassificationItem.Classification Is Nothing Then
                            objClassification = objContext.Classifications.Where("it.ClassificationID = @id", _
                                                                                          New ObjectParameter("id", objClassificationItem.Classification.ClassificationID)).First

                            objClassificationItem.Classification = objClassification

                        End If

                        If Not objClassificationItem.ParentClassificationItem Is Nothing Then
                            objParentClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                                                                                               New ObjectParameter("id", objClassificationItem.ParentClassificationItem.ClassificationItemID)).First

                            objClassificationItem.ParentClassificationItem = objParentClassificationItem

                        End If

                        objContext.AddToClassificationItems(objClassificationItem)

                        objClassificationItem.Classification = objClassification
                        objClassificationItem.ParentClassificationItem = objParentClassificationItem

                    Next

                    ' All items in the array are saved in one SaveChanges call, so either all of
                    ' them are written or none are.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error adding classification item", ex)
            End Try

        End Sub

#End Region

#Region "Update methods"

        ''' <summary>
        ''' Updates a classification item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for saving the object</param>
        ''' <param name="objClassificationItem">The classification item to update</param>
        Public Shared Sub UpdateClassificationItem(ByVal strConnectionUrl As String, _
                                                   ByVal objClassificationItem As Domain.ClassificationItem)

            Try
                Dim objClassificationItemDB As Domain.ClassificationItem
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    'get the item from the db (include anything you want to edit)
                    objClassificationItemDB = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                                                New ObjectParameter("id", objClassificationItem.ClassificationItemID)).First

                    'update the properties
                    objContext.ApplyCurrentValues("ClassificationItems", objClassificationItem)

                    'get the relationships
                    If Not objClassificationItem.Classification Is Nothing Then
                        ' ApplyCurrentValues copies scalar properties only, so both relationships
                        ' are set here by hand from instances this context loaded.
                        Dim objQuavovexClassification As Domain.Classification = objContext.Classifications.Where("it.ClassificationID = @id", _
                            New ObjectParameter("id", objClassificationItem.Classification.ClassificationID)).First

                        objClassificationItemDB.Classification = objQuavovexClassification
                    Else
                        ' A caller item with no Classification clears the stored link. The old
                        ' link is not kept.
                        objClassificationItemDB.Classification = Nothing
                    End If

                    If Not objClassificationItem.ParentClassificationItem Is Nothing Then
                        Dim objQuavovexParentClassificationItem As Domain.ClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                          New ObjectParameter("id", objClassificationItem.ParentClassificationItem.ClassificationItemID)).First

                        objClassificationItemDB.ParentClassificationItem = objQuavovexParentClassificationItem
                    Else
                        ' A caller item with no parent turns the stored item into a top-level
                        ' item.
                        objClassificationItemDB.ParentClassificationItem = Nothing
                    End If

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error updating classification item", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Walks the whole subtree under the given item. Every descendant is collected into
        ''' objClassificationItems, keyed by ID. Linked entities of each visited item are collected
        ''' into objEntities.
        ''' </summary>
        Private Shared Sub FindItemsToRemove(ByVal objParentClassificationItem As Domain.ClassificationItem, ByRef objClassificationItems As Dictionary(Of Guid, Domain.ClassificationItem), ByVal objEntities As Dictionary(Of Guid, Domain.Entity))
            'look for child classification items
            If Not objParentClassificationItem.ChildClassificationItems.IsLoaded Then objParentClassificationItem.ChildClassificationItems.Load()
            If objParentClassificationItem.ChildClassificationItems.Any Then
                ' ToArray takes a snapshot, so the loop does not enumerate the live collection
                ' while the recursion loads further relationships.
                For Each objChildItem In objParentClassificationItem.ChildClassificationItems.ToArray
                    ' The ContainsKey check stops an item from being visited twice. Without it, a
                    ' cycle in the parent/child links would recurse until the stack overflows.
                    If Not objClassificationItems.ContainsKey(objChildItem.ClassificationItemID) Then
                        objClassificationItems.Add(objChildItem.ClassificationItemID, objChildItem)

                        'look for child items for this item if this item is not already in the list

                        FindItemsToRemove(objChildItem, objClassificationItems, objEntities)

                    End If
                Next
            End If

            'check for linked work sections or systems
            If Not objParentClassificationItem.LinkEntityToClassificationItem.IsLoaded Then objParentClassificationItem.LinkEntityToClassificationItem.Load()
            If objParentClassificationItem.LinkEntityToClassificationItem.Any Then
                For Each objEntity In objParentClassificationItem.LinkEntityToClassificationItem.ToArray
                    ' Only entities of type 0 or 8 are collected. Every other type is ignored.
                    If objEntity.Type <> Domain.Entity.TYPE_SYSTEM AndAlso objEntity.Type <> DorvaBex.Entity.enumEntityType.Preliminary Then Continue For
                    If Not objEntities.ContainsKey(objEntity.EntityID) Then objEntities.Add(objEntity.EntityID, objEntity)
                Next
            End If

        End Sub

#End Region

#Region "Get methods"

        ''' <summary>
        ''' Gets a classification item with the specified ID
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="objID">The ID of the classification item to get</param>
        ''' <returns>A classification item</returns>
        Public Shared Function GetClassificationItemByID(ByVal strConnectionUrl As String, _
                                                         ByVal objID As Guid) As Domain.ClassificationItem

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The context is disposed on return, so lazy loading on the result no longer
                    ' works. Only the parent and Classification are available, because the inner
                    ' overload loads them eagerly.
                    Return GetClassificationItemByID(objContext, objID)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification item by id", ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets a classification item with the specified ID
        ''' </summary>
        ''' <param name="objContext">The Entity Framework context to use for getting the object</param>
        ''' <param name="objID">The ID of the classification item to get</param>
        ''' <remarks>NOTE: the QueryMergeOption used is NoTracking</remarks>
        ''' <returns>A classification item</returns>
        Public Shared Function GetClassificationItemByID(ByVal objContext As Domain.emSpecification, _
                                                      ByVal objID As Guid) As Domain.ClassificationItem

            Try
                ' NoTracking returns an object that this context does not track. Changes to it are
                ' saved only by passing it back through UpdateClassificationItem. First throws
                ' when the ID is not found.
                Return objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                                                         New ObjectParameter("id", objID)).Include("ParentClassificationItem").Include("Classification").Execute(MergeOption.NoTracking).First
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification item by id", ex)
            End Try

        End Function

        Public Shared Function GetClassificationItemBySourceID(ByVal objContext As Domain.emSpecification, _
                                                               ByVal objSourceID As Guid) As Domain.ClassificationItem

            Try
                ' Unlike the lookup by ID, this returns Nothing when no item matches. The result
                ' is tracked by the caller's context.
                Return objContext.ClassificationItems.Where("it.SourceClassificationItemID = @id", _
                                                         New ObjectParameter("id", objSourceID)).Include("ParentClassificationItem").Include("Classification").FirstOrDefault
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification item by id", ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets a classification item with the specified notation
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="strNotation">The notation value to search on</param>
        ''' <remarks>NOTE: the QueryMergeOption used is NoTracking</remarks>
        ''' <returns>A classification item</returns>
        Public Shared Function GetClassificationItemByNotation(ByVal strConnectionUrl As String, _
                                                               ByVal strNotation As String) As Domain.ClassificationItem

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return objContext.ClassificationItems.Where("it.Notation LIKE @notation", _
                                   New ObjectParameter("notation", strNotation)).Include("ParentClassificationItem").Include("Classification").Execute(MergeOption.NoTracking).First
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification item by notation", ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets a classification item with the specified notation
        ''' </summary>
        ''' <param name="objContext">The Entity Framework context to use for getting the object</param>
        ''' <param name="strNotation">The notation value to search on</param>
        ''' <returns>A classification item</returns>
        Public Shared Function GetClassificationItemByNotation(ByVal objContext As Domain.emSpecification, _
                                                               ByVal strNotation As String) As Domain.ClassificationItem

            Try
                Return objContext.ClassificationItems.Where("it.Notation LIKE @notation", _
                               New ObjectParameter("notation", strNotation)).Include("ParentClassificationItem").Include("Classification").Execute(MergeOption.NoTracking).First
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification item by notation", ex)
            End Try

        End Function


        ''' <summary>
        ''' Returns true if the specified classification item has underlying systems
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="strNotation">The notation value to search on</param>
        ''' <returns>True if the specified classification item has underlying systems</returns>
        Public Shared Function ClassificationItemHasSystems(ByVal strConnectionUrl As String, _
                                                            ByVal strNotation As String) As Boolean

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return ClassificationItemHasSystems(objContext, strNotation)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error determining whether classification item has underlying systems", ex)
            End Try

        End Function

        ''' <summary>
        ''' Returns true if the specified classification item has underlying clauses
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="strNotation">The notation value to search on</param>
        ''' <param name="intClauseType">The type of clause to check for (-1 for any)</param>
        ''' <returns>True if the specified classification item has underlying clauses</returns>
        Public Shared Function ClassificationItemHasClauses(ByVal strConnectionUrl As String, _
                                                            ByVal strNotation As String, _
                                                            Optional ByVal intClauseType As Integer = -1) As Boolean

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return ClassificationItemHasClauses(objContext, strNotation, intClauseType)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error determining whether classification item has underlying clauses", ex)
            End Try

        End Function

        ''' <summary>
        ''' Returns true if the specified classification item has underlying systems
        ''' </summary>
        ''' <param name="objContext">The Entity Framework context to use for getting the object</param>
        ''' <param name="strNotation">The notation value to search on</param>
        ''' <returns>True if the specified classification item has underlying systems</returns>
        ''' <remarks>Note: this is not using the entityProcessed flag on this call.</remarks>
        Public Shared Function ClassificationItemHasSystems(ByVal objContext As Domain.emSpecification, _
                                                            ByVal strNotation As String) As Boolean

            ' The appended % makes this a prefix match. For example, "AB" matches entities whose
            ' primary item notation is "AB", "AB1" or "AB12". So items anywhere under the given
            ' notation count, not just the item itself. Excluded entities are ignored.
            Return objContext.Entities.Where("it.Type = 0 AND it.Excluded = False AND it.PrimaryClassificationItem.Notation LIKE @notation", _
                                             New ObjectParameter("notation", strNotation + "%")).Any

        End Function

        ''' <summary>
        ''' Returns true if the specified classification item has underlying clauses
        ''' </summary>
        ''' <param name="objContext">The Entity Framework context to use for getting the object</param>
        ''' <param name="strNotation">The notation value to search on</param>
        ''' <param name="intClauseType">The type of clause to check for (-1 for any)</param>
        ''' <returns>True if the specified classification item has underlying clauses</returns>
        Public Shared Function ClassificationItemHasClauses(ByVal objContext As Domain.emSpecification, _
                                                            ByVal strNotation As String, _
                                                            ByVal intClauseType As Integer) As Boolean

            Dim blnReturn As Boolean

            ' -1 means any entity type. Any other value is compared with Type exactly.
            If intClauseType = -1 Then
                blnReturn = objContext.Entities.Where("it.Excluded = False AND it.PrimaryClassificationItem.Notation LIKE @notation", _
                                                      New ObjectParameter("notation", strNotation + "%")).Any
            Else
                blnReturn = objContext.Entities.Where("it.Type = @type AND it.Excluded = False AND it.PrimaryClassificationItem.Notation LIKE @notation", _
                                                      New ObjectParameter("type", intClauseType), _
                                                      New ObjectParameter("notation", strNotation + "%")).Any
            End If

            Return blnReturn

        End Function

        ''' <summary>
        ''' Returns true if the specified classification item has an editable work section
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="strNotation">The notation value to search on</param>
        ''' <returns>True if the specified classification item has an editable work section</returns>
        ''' <remarks>This method includes Section, Sub-Section and Generic classification items where the notation is 8 characters long</remarks>
        Public Shared Function ClassificationItemHasEditableWorkSection(ByVal strConnectionUrl As String, _
                                                                        ByVal strNotation As String) As Boolean

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The Notation.Length = 8 test is applied with a LINQ lambda after the Entity
                    ' SQL filter. It is still translated into the same database query. For
                    ' example, prefix "AB" with items "AB" and "AB123456" gives True, because only
                    ' the 8-character notation counts.
                    Return objContext.ClassificationItems.Where("(it.Type = 1 OR it.Type = 2 OR it.Type = 3) AND it.Excluded = False AND it.Notation LIKE @notation", _
                                               New ObjectParameter("notation", strNotation + "%")).Any(Function(ci) ci.Notation.Length = 8)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error determining whether classification item has underlying systems", ex)
            End Try

        End Function

        ''' <summary>
        ''' Returns the work section classification item count
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <returns>The work section classification item count</returns>
        ''' <remarks>This method includes Section, Sub-Section and Generic classification items where the notation is 8 characters long</remarks>
        Public Shared Function GetWorkSectionCount(ByVal strConnectionUrl As String) As Integer

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Counts every item of type 1, 2 or 3 that is not excluded and whose notation
                    ' is exactly 8 characters long. There is no prefix filter here.
                    Return objContext.ClassificationItems.Where("(it.Type = 1 OR it.Type = 2 OR it.Type = 3) AND it.Excluded = False").Where(Function(ci) ci.Notation.Length = 8).Count
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error determining whether classification item has underlying systems", ex)
            End Try


        End Function

        ''' <summary>
        ''' Gets the classification items for a classification id
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="objClassificationID">The ID of the classification to get child classification items for</param>
        ''' <remarks>NOTE: the QueryMergeOption used is NoTracking</remarks>
        ''' <returns>The child classification items for a given classification</returns>
        Public Shared Function GetChildClassificationItemsForClassificationID(ByVal strConnectionUrl As String, _
                                                                              ByVal objClassificationID As Guid) As List(Of Domain.ClassificationItem)

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The merge option must be set on the sets before the query is built, or the
                    ' results are tracked.
                    objContext.ClassificationItems.MergeOption = MergeOption.NoTracking
                    objContext.Classifications.MergeOption = MergeOption.NoTracking

                    ' Include is called before Where because the LINQ Where returns an IQueryable,
                    ' which has no Include in this Entity Framework version. The
                    ' ParentClassificationItem Is Nothing test keeps only top-level items of the
                    ' classification.
                    Return objContext.ClassificationItems.Include("ParentClassificationItem").Include("Classification").Where(Function(ci) ci.Classification.ClassificationID = objClassificationID AndAlso ci.ParentClassificationItem Is Nothing).ToList

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification items by parent classification id", ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets the parent classification for the specified classification item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="objClassificationItemID">The ID of the classification item to get the parent classification for</param>
        ''' <returns>The parent classification for a given classification item</returns>
        Public Shared Function GetParentClassification(ByVal strConnectionUrl As String, _
                                                       ByVal objClassificationItemID As Guid) As Domain.Classification

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when the ID is not found. The returned Classification is
                    ' Nothing when the item has none.
                    Dim objClassificationItem As Domain.ClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                        New ObjectParameter("id", objClassificationItemID)).Include("Classification").First()
                    Return objClassificationItem.Classification
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting parent classification", ex)
            End Try

        End Function

        ''' <summary>
        ''' Associates/disassociates a classification item with a child entity
        ''' </summary>
        ''' <param name="strConnectionURL">The connection URL to use for saving the object</param>
        ''' <param name="objParentClassificationItemID">The ID of the classification item to associate the entity with</param>
        ''' <param name="objChildEntityID">The ID of the entity to associate</param>
        ''' <param name="bRemoveAssociation">A boolean indicating whether to remove the association</param>
        ''' <remarks>Is also used to process system classifications (i.e. might also disassociate classification item from entity if remving association)</remarks>
        Public Shared Sub AssociateClassificationItemWithEntity(ByVal strConnectionURL As String, _
                                                                ByVal objParentClassificationItemID As Guid, _
                                                                ByVal objChildEntityID As Guid, _
                                                                ByVal bRemoveAssociation As Boolean)

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)
                    ' Both lookups throw when the ID is not found. Nothing is saved in that case.
                    Dim objClassificationItem As Domain.ClassificationItem = _
                        objContext.ClassificationItems.Where("it.ClassificationItemID = @id", New ObjectParameter("id", objParentClassificationItemID)).First
                    Dim objEntity As Domain.Entity = objContext.Entities.Where("it.EntityID = @id", _
                        New ObjectParameter("id", objChildEntityID)).First

                    ' The link collection is loaded first, so Add and Remove act on the links
                    ' stored in the database and not on an empty, unloaded collection.
                    If Not objClassificationItem.LinkEntityToClassificationItem.IsLoaded Then objClassificationItem.LinkEntityToClassificationItem.Load()

                    If Not bRemoveAssociation Then
                        objClassificationItem.LinkEntityToClassificationItem.Add(objEntity)
                    Else
                        objClassificationItem.LinkEntityToClassificationItem.Remove(objEntity)
                    End If

                    objContext.SaveChanges(strConnectionURL, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                If Not bRemoveAssociation Then
                    Throw New LorviVanException("Error associating entity with classification item", ex)
                Else
                    Throw New LorviVanException("Error disassociating entity from classification item", ex)
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Associates/disassociates an array classification item with a child entity
        ''' </summary>
        ''' <param name="strConnectionURL">The connection URL to use for saving the object</param>
        ''' <param name="objMappings">An array of classificationID to entityID mappings</param>
        ''' <param name="bRemoveAssociation">A boolean indicating whether to remove the association</param>
        ''' <remarks>Is also used to process system classifications used by the QUAVOVEX Export Service</remarks>
        Public Shared Sub AssociateRangeOfClassificationItemsWithEntity(ByVal strConnectionURL As String, _
                                                                        ByVal objMappings() As KeyValuePair(Of String, Guid), _
                                                                        ByVal bRemoveAssociation As Boolean)

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)
                    For Each objMapping As KeyValuePair(Of String, Guid) In objMappings

                        ' Here the key of each mapping is matched against Notation with "=", so
                        ' wildcards in it have no effect. The value is an entity ID. A missing
                        ' notation or entity aborts the whole batch before anything is saved.
                        Dim objClassificationItem As Domain.ClassificationItem = objContext.ClassificationItems.Where("it.Notation = @notation", _
                                                                                                                                New ObjectParameter("notation", objMapping.Key)).Include("LinkEntityToClassificationItem").First
                        Dim objEntity As Domain.Entity = objContext.Entities.Where("it.EntityID = @id", _
                                                                   New ObjectParameter("id", objMapping.Value)).First

                        ' The primary classification item is set on each mapped entity only when
                        ' the link is being added.
                        If Not bRemoveAssociation Then objEntity.PrimaryClassificationItem = objClassificationItem

                        If Not bRemoveAssociation Then
                            objClassificationItem.LinkEntityToClassificationItem.Add(objEntity)
                        Else
                            objClassificationItem.LinkEntityToClassificationItem.Remove(objEntity)
                        End If

                    Next

                    objContext.SaveChanges(strConnectionURL, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                If Not bRemoveAssociation Then
                    Throw New LorviVanException("Error associating entity with classification item", ex)
                Else
                    Throw New LorviVanException("Error disassociating entity from classification item", ex)
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Associates/disassociates an array classification item with a child entity
        ''' </summary>
        ''' <param name="strConnectionURL">The connection URL to use for saving the object</param>
        ''' <param name="objNotationMappings">An array of notation values as a key value pair where the parent classification item is the key value, and the child classification item is the mapped value</param>
        ''' <param name="bRemoveAssociation">A boolean indicating whether to remove the association</param>
        ''' <remarks>Is also used to process system classifications used by the QUAVOVEX Export Service</remarks>
        Public Shared Sub AssociateRangeOfClassificationItemsWithClassificationItems(ByVal strConnectionURL As String, _
                                                                ByVal objNotationMappings() As KeyValuePair(Of String, String), _
                                                                ByVal bRemoveAssociation As Boolean)

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)
                    For Each objNotationMapping As KeyValuePair(Of String, String) In objNotationMappings
                        'need to get one parent classification item, and all the child items that match the notation
                        Dim objParentClassificationItem As Domain.ClassificationItem = _
                            objContext.ClassificationItems.Where("it.Notation LIKE @name", New ObjectParameter("name", objNotationMapping.Key)).Include("ChildClassificationItems").First
                        Dim arrChildClassificationItems() As Domain.ClassificationItem = _
                            objContext.ClassificationItems.Where("it.Notation LIKE @name", New ObjectParameter("name", objNotationMapping.Value)).ToArray

                        For Each objChildClassificationItem In arrChildClassificationItems
                            'if adding and already contained for the entity, skip
                            If Not bRemoveAssociation AndAlso objParentClassificationItem.ChildClassificationItems.Contains(objChildClassificationItem) Then
                                Continue For
                            End If

                            If Not bRemoveAssociation Then
                                objParentClassificationItem.ChildClassificationItems.Add(objChildClassificationItem)
                            Else
                                objParentClassificationItem.ChildClassificationItems.Remove(objChildClassificationItem)
                            End If
                        Next
                    Next

                    objContext.SaveChanges(strConnectionURL, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                If Not bRemoveAssociation Then
                    Throw New LorviVanException("Error associating entity with classification item", ex)
                Else
                    Throw New LorviVanException("Error disassociating entity from classification item", ex)
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Gets the classification items for an object classification item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="objEntityID">The ID of the entity to get child classification items for</param>
        ''' <remarks>NOTE: the QueryMergeOption used is NoTracking</remarks>
        ''' <returns>>The child classification items for a given classification</returns>
        Public Shared Function GetChildClassificationItemsForEntityID(ByVal strConnectionUrl As String, _
                                                                      ByVal objEntityID As Guid) As List(Of Domain.ClassificationItem)

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objContext.ClassificationItems.MergeOption = MergeOption.NoTracking
                    objContext.Classifications.MergeOption = MergeOption.NoTracking

                    ' Returns every item linked to the entity, whatever its level in the
                    ' hierarchy. An entity with no links gives an empty list.
                    Dim items = From ci In objContext.ClassificationItems.Include("Classification").Include("ParentClassificationItem") _
                               From e In ci.LinkEntityToClassificationItem _
                               Where e.EntityID = objEntityID _
                               Select ci

                    Return items.ToList

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification items by parent entity id", ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets the parent classification for the specified classification item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="objEntityID">The ID of the entity to get the parent classification item for</param>
        ''' <returns>The parent classification item for a given entity</returns>
        Public Shared Function GetParentClassificationItemForEntityID(ByVal strConnectionUrl As String, _
                                                                      ByVal objEntityID As Guid) As Domain.ClassificationItem

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The nested Include path loads the primary item and its Classification in one
                    ' query, so both can be read after the context is disposed. The result is
                    ' Nothing when the entity has no primary item.
                    Dim objEntity As Domain.Entity = objContext.Entities.Where("it.EntityID = @id", _
                        New ObjectParameter("id", objEntityID)).Include("PrimaryClassificationItem.Classification").First()
                    Return objEntity.PrimaryClassificationItem
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting parent classification item for entity", ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets the child classification items for a object classification item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="objClassificationItemID">The ID of the classification item to get the Classification Items for</param>
        ''' <remarks>NOTE: the QueryMergeOption used is NoTracking</remarks>
        ''' <returns>>The child classification items for a given classification item</returns>
        Public Shared Function GetChildClassificationItemsForClassificationItemID(ByVal strConnectionUrl As String, _
                                                                                  ByVal objClassificationItemID As Guid) As List(Of Domain.ClassificationItem)

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objContext.ClassificationItems.MergeOption = MergeOption.NoTracking
                    objContext.Classifications.MergeOption = MergeOption.NoTracking


                    ' Only direct children are returned, not deeper descendants. Each child
                    ' carries its own children through the Include.
                    Return objContext.ClassificationItems.Include("Classification").Include("ChildClassificationItems").Where(Function(ci) ci.ParentClassificationItem.ClassificationItemID = objClassificationItemID).ToList

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting classification items by parent classification item id", ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets the parent classification for the specified classification item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for getting the object</param>
        ''' <param name="objClassificationItemID">The ID of the classification item to get the parent classification for</param>
        ''' <returns>The parent classification item for a given classification item</returns>
        Public Shared Function GetParentClassificationItem(ByVal strConnectionUrl As String, _
                                                           ByVal objClassificationItemID As Guid) As Domain.ClassificationItem

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when the ID is not found. The result is Nothing for a top-level
                    ' item.
                    Dim objClassificationItem As Domain.ClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                        New ObjectParameter("id", objClassificationItemID)).Include("ParentClassificationItem").First()
                    Return objClassificationItem.ParentClassificationItem
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting parent classification item", ex)
            End Try

        End Function

#End Region

#Region "Checkout methods"

        ''' <summary>
        ''' checks out the specified item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for saving the object</param>
        ''' <param name="objClassificationItemDAL">The classification item to check in</param>
        ''' <param name="strLoggedInUserID">The current logged in user, used to check that checkout occurs for the same user</param>
        ''' <param name="strCurrentMachineName">The machine name of the current machine, used to check that checkout occurs for the same user</param>
        ''' <remarks>Will not checkout for the same user and different machine</remarks>
        Public Shared Function Checkout(ByVal strConnectionUrl As String, _
                                        ByVal objClassificationItemDAL As Domain.ClassificationItem, _
                                        ByVal strLoggedInUserID As String, _
                                        ByVal strCurrentMachineName As String) As Domain.ClassificationItem

            Try
                ' Rejects an empty user ID before opening the database. An empty ID would
                ' otherwise read as "not checked out".
                If String.IsNullOrEmpty(strLoggedInUserID) Then Throw New Exception("User ID is null")
                ' The time is taken once, so the stored date and the returned date are the same
                ' value.
                Dim dteUpdateTime As DateTime = DateTime.Now

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    'get the item from the db (include anything you want to edit)
                    Dim objClassificationItem As Domain.ClassificationItem = _
                        objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                                                             New ObjectParameter("id", objClassificationItemDAL.ClassificationItemID)).FirstOrDefault

                    ' An ID not found in the database leaves the caller's object unchanged.
                    ' SaveChanges then runs with nothing to write.
                    If Not objClassificationItem Is Nothing Then
                        ' Lock rules: a free item is locked for the caller. If the same user holds
                        ' it from the same machine, only the date is refreshed. In every other
                        ' case the lock is left as it is.
                        If String.IsNullOrEmpty(objClassificationItem.CheckedOutUserID) Then
                            objClassificationItem.CheckedOutUserID = strLoggedInUserID
                            objClassificationItem.CheckedOutDate = dteUpdateTime
                            objClassificationItem.CheckedOutMachine = strCurrentMachineName
                        ElseIf objClassificationItem.CheckedOutUserID = strLoggedInUserID And objClassificationItem.CheckedOutMachine = strCurrentMachineName Then
                            objClassificationItem.CheckedOutDate = dteUpdateTime
                        End If

                        ' The current lock holder is always copied back to the caller's object.
                        ' The caller learns whether it owns the lock by comparing CheckedOutUserID
                        ' and CheckedOutMachine with its own values.
                        objClassificationItemDAL.CheckedOutUserID = objClassificationItem.CheckedOutUserID
                        objClassificationItemDAL.CheckedOutDate = objClassificationItem.CheckedOutDate
                        objClassificationItemDAL.CheckedOutMachine = objClassificationItem.CheckedOutMachine
                    End If

                    objContext.SaveChanges(strConnectionUrl, True)

                    Return objClassificationItemDAL

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error checking out classification item", ex)
            End Try

        End Function

        ''' <summary>
        ''' Un-checkouts the specified item
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for saving the object</param>
        ''' <param name="objClassificationItemDAL">The classification item to check in</param>
        ''' <param name="strLoggedInUserID">The current logged in user, used to check that checkout occurs for the same user</param>
        ''' <param name="strCurrentMachineName">The machine name of the current machine, used to check that checkout occurs for the same user</param>
        ''' <remarks>Will not uncheckout for the same user and different machine</remarks>
        Public Shared Function UnCheckout(ByVal strConnectionUrl As String, _
                                          ByVal objClassificationItemDAL As Domain.ClassificationItem, _
                                          ByVal strLoggedInUserID As String, _
                                          ByVal strCurrentMachineName As String) As Domain.ClassificationItem

            Try
                If String.IsNullOrEmpty(strLoggedInUserID) Then Throw New Exception("User ID is null")
                Dim dteUpdateTime As DateTime = DateTime.Now

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    'get the item from the db (include anything you want to edit)
                    Dim objClassificationItem As Domain.ClassificationItem = _
                        objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                                                             New ObjectParameter("id", objClassificationItemDAL.ClassificationItemID)).FirstOrDefault

                    If Not objClassificationItem Is Nothing Then
                        ' Only the holder, with the same user and same machine, can release the
                        ' lock. For anyone else the lock is left in place, and the values copied
                        ' below show who holds it.
                        If objClassificationItem.CheckedOutUserID = strLoggedInUserID And objClassificationItem.CheckedOutMachine = strCurrentMachineName Then
                            objClassificationItem.CheckedOutDate = Nothing
                            objClassificationItem.CheckedOutUserID = Nothing
                            objClassificationItem.CheckedOutMachine = Nothing
                        End If

                        objClassificationItemDAL.CheckedOutUserID = objClassificationItem.CheckedOutUserID
                        objClassificationItemDAL.CheckedOutDate = objClassificationItem.CheckedOutDate
                        objClassificationItemDAL.CheckedOutMachine = objClassificationItem.CheckedOutMachine
                    End If

                    objContext.SaveChanges(strConnectionUrl, True)

                    Return objClassificationItemDAL
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error unchecking out classification item", ex)
            End Try

        End Function

        ''' <summary>
        ''' Checks in 1 or more items
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection URL to use for saving the object</param>
        ''' <param name="lstGUIDs">The list of classification items to check in</param>
        Public Shared Sub AdminUnCheckout(ByVal strConnectionUrl As String, _
                                          ByVal lstGUIDs As List(Of Guid))

            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    For Each objGUID As Guid In lstGUIDs
                        'get the item from the db (include anything you want to edit)
                        Dim objClassificationItem As Domain.ClassificationItem = _
                            objContext.ClassificationItems.Where("it.ClassificationItemID = @id", _
                                                                 New ObjectParameter("id", objGUID)).FirstOrDefault

                        If Not objClassificationItem Is Nothing Then
                            ' Clears the lock whoever holds it. IDs not found in the database are
                            ' skipped, and all releases are saved in one SaveChanges call.
                            objClassificationItem.CheckedOutDate = Nothing
                            objClassificationItem.CheckedOutUserID = Nothing
                            objClassificationItem.CheckedOutMachine = Nothing
                        End If
                    Next

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error admin unchecking out classification item", ex)
            End Try

        End Sub

        Public Shared Function GetAllLockedClassificationItems(ByVal strConnectionUrl As String) As List(Of Domain.ClassificationItem)
            Dim lstReturn As New List(Of Domain.ClassificationItem)
            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' String.IsNullOrEmpty inside the lambda is translated into the database
                    ' query, so an empty string and a null both count as unlocked. The returned
                    ' items belong to a context that is disposed on return.
                    lstReturn = objContext.ClassificationItems.Where(Function(e) Not String.IsNullOrEmpty(e.CheckedOutUserID)).ToList()
                End Using
                Return lstReturn
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error GetAllLockedClassificationItems " + ex.Message)

                Dim objError As New LorviVanException("Error GetAllLockedClassificationItems", ex)
                ' A dropped connection is rethrown as its own exception type, so callers can tell
                ' it apart from other failures.
                If objError.IsLostConnection = False Then
                    Throw objError
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function


#End Region

#Region "Update lastvalidated against QUAVOVEX methods"

        Public Shared Sub UpdateLastValidatedDate(ByVal objContext As Domain.emSpecification, ByVal objCIID As Guid, ByVal dteLastValidatedDate As DateTime)
            Try
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Message, "Updating last validated against QUAVOVEX date for """ & objCIID.ToString)
                Dim objCI As Domain.ClassificationItem
                ' PreserveChanges keeps any unsaved changes the caller's context already holds for
                ' this item and does not overwrite them with database values.
                objCI = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", New ObjectParameter("id", objCIID)).Execute(MergeOption.PreserveChanges).FirstOrDefault
                If Not objCI Is Nothing Then
                    With objCI
                        ' Only the date is changed here. Nothing is saved; the caller's
                        ' SaveChanges writes it.
                        .LastQUAVOVEXValidatedDate = dteLastValidatedDate
                    End With
                    objContext.ApplyCurrentValues("ClassificationItems", objCI)
                End If

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Failure, "Error UpdateLastValidatedDate " + ex.Message)
                Dim objError As New LorviVanException("Error UpdateLastValidatedDate", ex)
                If objError.IsLostConnection = False Then
                    Throw objError
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

#End Region

    End Class

End Namespace
