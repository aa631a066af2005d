' Stores, changes, deletes and reads the link rows that join classification items to source
' documents through an Entity Framework object context. Each shared method opens its own context
' from the connection URL via ConnectionFactory, finds entities with parameterised Entity SQL
' filters on "it", and, for writes, commits with the URL-aware SaveChanges overload. No context or
' entity is shared between calls, so objects passed in or returned are detached from any context
' these methods open. Every failure is logged and rethrown as a LorviVanException that wraps the
' original exception.
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses

Imports LorviVan.Domain
Imports System.Linq
Imports System.Collections.Generic
Imports QUAVOVEXLogging

Namespace Repositories
    ''' <summary>
    ''' Declared MustInherit and holding only shared members, so the class is never instantiated and
    ''' serves as a holder for these operations.
    ''' </summary>
    Public MustInherit Class LinkSourceDocumentToCIRepository
        ''' <summary>
        ''' The caller builds the link entity; this method only wires it to the stored
        ''' classification item and source document before saving.
        ''' </summary>
        Public Shared Sub AddLinkSourceDocumentToClassificationItem(ByVal strConnectionUrl As String, ByVal objClassificationItemID As Guid, ByVal objSourceDocumentID As Guid, ByVal objLinkSourceDocumentToClassificationItem As LinkClassificationItemToSourceDocument)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when no row has this ID, so an unknown classification item or
                    ' source document ends in the Catch block rather than returning quietly.
                    Dim objClassificationItem As ClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", New ObjectParameter("id", objClassificationItemID)).First()
                    Dim objSourceDocument As SourceDocument = objContext.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceDocumentID)).First()
                    ' Sets the navigation property to the document loaded in this context, so the
                    ' link refers to the tracked entity rather than a detached copy.
                    objLinkSourceDocumentToClassificationItem.SourceDocument = objSourceDocument

                    ' Adding the link to the item's collection ties it to that item and brings it
                    ' into the context as a new object, so no explicit ClassificationItemID
                    ' assignment is needed here.
                    objClassificationItem.LinkClassificationItemToSourceDocuments.Add(objLinkSourceDocumentToClassificationItem)

                    'Lock the the lock file
                    ' The write lock is taken only after all queries and changes are prepared, so
                    ' it is held just for the save.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                ' The inner exception is kept in the wrapper, so the original cause stays
                ' available to callers as well as in the log.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding LinkSourceDocumentToClassificationItem", ex)

            End Try
        End Sub
        ''' <summary>
        ''' Links one classification item to many documents in a single save; documents in the list
        ''' that are not found in the database are skipped rather than failing the batch.
        ''' </summary>
        Public Shared Sub AddLinkSourceDocumentsToClassificationItem(ByVal strConnectionUrl As String, ByVal objClassificationItemID As Guid, ByVal lstSourceDocuments As List(Of SourceDocument))
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objClassificationItem As ClassificationItem = objContext.ClassificationItems.Where("it.ClassificationItemID = @id", New ObjectParameter("id", objClassificationItemID)).First()

                    ' Taken once before the loop, so every link created in this call gets the same
                    ' DateModified value.
                    Dim dtModificationTime = DateTime.Now
                    For Each objSourceDocument In lstSourceDocuments
                        ' FirstOrDefault rather than First: a missing document yields Nothing and
                        ' is passed over, unlike the item lookup above, which throws.
                        Dim objSourceDocumentFromDB = objContext.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceDocument.SourceID)).FirstOrDefault()
                        If objSourceDocumentFromDB IsNot Nothing Then
                            ' The key values come from the arguments, while the navigation set on
                            ' the next line points at the entity loaded in this context, not the
                            ' caller's SourceDocument object.
                            Dim lkToAdd = New LinkClassificationItemToSourceDocument With {.SourceID = objSourceDocument.SourceID, .ClassificationItemID = objClassificationItemID, .DateModified = dtModificationTime}
                            lkToAdd.SourceDocument = objSourceDocumentFromDB
                            objClassificationItem.LinkClassificationItemToSourceDocuments.Add(lkToAdd)
                        End If
                    Next

                    'Lock the the lock file
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding multiple LinkSourceDocumentToClassificationItem", ex)
            End Try
        End Sub

        ''' <summary>
        ''' The passed link is used only for its two key values; the row deleted is the one loaded
        ''' from this context.
        ''' </summary>
        Public Shared Sub RemoveLinkSourceDocumentToClassificationItem(ByVal strConnectionUrl As String, ByVal objLinkSourceDocumentToClassificationItem As LinkClassificationItemToSourceDocument)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The argument is not tracked by this newly opened context, so the matching
                    ' row is loaded by its composite key (ClassificationItemID plus SourceID)
                    ' before DeleteObject can remove it; no match makes First throw.
                    Dim objDeleteLink As LinkClassificationItemToSourceDocument = objContext.LinkClassificationItemToSourceDocuments.Where("it.ClassificationItemID = @ClassificationItemID AND it.SourceID = @SourceID", New ObjectParameter("ClassificationItemID", objLinkSourceDocumentToClassificationItem.ClassificationItemID), New ObjectParameter("SourceID", objLinkSourceDocumentToClassificationItem.SourceID)).First()
                    objContext.DeleteObject(objDeleteLink)

                    'Lock the the lock file
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing LinkSourceDocumentToClassificationItem", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same deletion as the overload above, but the composite key is given directly as two
        ''' GUIDs.
        ''' </summary>
        Public Shared Sub RemoveLinkSourceDocumentToClassificationItem(ByVal strConnectionUrl As String, ByVal objClassificationItemID As Guid, ByVal objSourceID As Guid)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objDeleteLink As LinkClassificationItemToSourceDocument = objContext.LinkClassificationItemToSourceDocuments.Where("it.ClassificationItemID = @ClassificationItemID AND it.SourceID = @SourceID", New ObjectParameter("ClassificationItemID", objClassificationItemID), New ObjectParameter("SourceID", objSourceID)).First()
                    objContext.DeleteObject(objDeleteLink)

                    'Lock the the lock file
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing LinkSourceDocumentToClassificationItem", ex)
            End Try
        End Sub
        ''' <summary>
        ''' Copies the caller's scalar values onto the stored link that has the same composite key.
        ''' </summary>
        Public Shared Sub UpdateLinkSourceDocumentToClassificationItem(ByVal strConnectionUrl As String, ByVal objLinkSourceDocumentToClassificationItem As LinkClassificationItemToSourceDocument)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The loaded entity is not read afterwards, but ApplyCurrentValues needs an
                    ' entity with the same key already tracked in this context, so this query must
                    ' run first; it also makes a missing row throw.
                    Dim objLinkToUpdate As LinkClassificationItemToSourceDocument = objContext.LinkClassificationItemToSourceDocuments.Where("it.ClassificationItemID = @ClassificationItemID AND it.SourceID = @SourceID", New ObjectParameter("ClassificationItemID", objLinkSourceDocumentToClassificationItem.ClassificationItemID), New ObjectParameter("SourceID", objLinkSourceDocumentToClassificationItem.SourceID)).First()
                    ' The entity set name must match the model's set exactly; the changed scalar
                    ' properties of the tracked link are set from the argument and marked modified
                    ' for the save.
                    objContext.ApplyCurrentValues("LinkClassificationItemToSourceDocuments", objLinkSourceDocumentToClassificationItem)

                    'Lock the the lock file
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating LinkSourceDocumentToClassificationItem", ex)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the single link for a classification item and source pair; a missing pair ends
        ''' in a LorviVanException rather than Nothing.
        ''' </summary>
        Public Shared Function GetLinkSourceDocumentToClassificationItemByID(ByVal strConnectionUrl As String, ByVal objClassificationItemID As Guid, ByVal objSourceID As Guid) As LinkClassificationItemToSourceDocument
            Try
                Dim objReturn As LinkClassificationItemToSourceDocument

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First runs the query inside the Using block, so the entity is loaded before
                    ' the context is disposed and returned afterwards.
                    objReturn = objContext.LinkClassificationItemToSourceDocuments.Where("it.ClassificationItemID = @ClassificationItemID AND it.SourceID = @SourceID", New ObjectParameter("ClassificationItemID", objClassificationItemID), New ObjectParameter("SourceID", objSourceID)).First()
                End Using

                Return objReturn
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkSourceDocumentToClassificationItem by id", ex)
            End Try
        End Function
        ''' <summary>
        ''' Returns every link for one source document; when none exist the result is an empty list,
        ''' not an error.
        ''' </summary>
        Public Shared Function GetLinkSourceDocumentToClassificationItemBySourceID(ByVal strConnectionUrl As String, ByVal objSourceID As Guid) As List(Of LinkClassificationItemToSourceDocument)
            Try
                Dim objReturn As List(Of LinkClassificationItemToSourceDocument)

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList forces the query to run while the context is still open, so the
                    ' returned list is fully loaded.
                    objReturn = objContext.LinkClassificationItemToSourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceID)).ToList()
                End Using

                Return objReturn
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkSourceDocumentToClassificationItem by SourceDocument id", ex)
            End Try
        End Function
        ''' <summary>
        ''' Mirror of the lookup by source ID, filtering on the classification item instead; again
        ''' an empty list means no links.
        ''' </summary>
        Public Shared Function GetLinkSourceDocumentToClassificationItemByClassificationItemID(ByVal strConnectionUrl As String, ByVal objClassificationItemID As Guid) As List(Of LinkClassificationItemToSourceDocument)
            Try
                Dim objReturn As List(Of LinkClassificationItemToSourceDocument)

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objReturn = objContext.LinkClassificationItemToSourceDocuments.Where("it.ClassificationItemID = @id", New ObjectParameter("id", objClassificationItemID)).ToList()
                End Using

                Return objReturn
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkSourceDocumentToClassificationItem by ClassificationItem id", ex)
            End Try
        End Function
    End Class
End Namespace
