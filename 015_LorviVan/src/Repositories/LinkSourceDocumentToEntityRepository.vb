' Creates, reads, updates and deletes the rows that link an entity to a source document. Each
' public method opens its own object context from the connection URL, except the bulk add, which
' can reuse a context the caller supplies. Lookups go by the pair EntityID and SourceID, or by
' either one alone for the list queries. Writes first load the tracked rows the change applies to,
' then save through the context's SaveChanges overload that takes the connection URL. Every public
' method logs the error message and rethrows the error wrapped in a LorviVanException.
Imports System.Data.Objects
Imports QUAVOVEXLogging

Namespace Repositories
    ''' <summary>
    ''' All members are Shared, and MustInherit keeps the class from being instantiated directly.
    ''' </summary>
    Public MustInherit Class LinkSourceDocumentToEntityRepository

        ''' <summary>
        ''' Attaches a link the caller built to an existing entity and source document. Both are
        ''' looked up by ID with First, so a missing entity or document throws and is wrapped. The
        ''' link's SourceDocument is pointed at the loaded document, and the link is added to the
        ''' entity's collection, which makes the context insert it on save. Unlike the bulk add,
        ''' this method does not check for an existing link for the same pair.
        ''' </summary>
        Public Shared Sub AddLinkSourceDocumentToEntity(strConnectionUrl As String, objEntityID As Guid, objSourceDocumentID As Guid, objLinkSourceDocumentToEntity As Domain.LinkEntityToSourceDocument)
            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objEntity As Domain.Entity = context.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).First()
                    Dim objSourceDocument As Domain.SourceDocument = context.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceDocumentID)).First()
                    objLinkSourceDocumentToEntity.SourceDocument = objSourceDocument
                    objEntity.LinkEntityToSourceDocuments.Add(objLinkSourceDocumentToEntity)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding LinkSourceDocumentToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Adds links to source documents for an entity. Assumption that all exist as entities.
        ''' </summary>
        Public Shared Sub AddLinkSourceDocumentsToEntity(strConnectionUrl As String, ByVal objEntityID As Guid, ByVal lstSourceDocuments As List(Of Domain.SourceDocument), objParentEntityID As Guid, intLevel As Integer, ByVal objContext As Domain.emSpecification)
            Try
                ' With no context given, a fresh one is opened and disposed after the work. A
                ' caller's context is left open, so the caller controls its lifetime, and the
                ' SaveChanges inside the worker also saves any other pending changes already
                ' tracked on that context.
                If objContext Is Nothing Then
                    Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                        DoAddLinkSourceDocumentsToEntity(strConnectionUrl, objEntityID, lstSourceDocuments, objParentEntityID, intLevel, context)
                    End Using
                Else
                    DoAddLinkSourceDocumentsToEntity(strConnectionUrl, objEntityID, lstSourceDocuments, objParentEntityID, intLevel, objContext)
                End If
            Catch ex As Exception
                ' Errors from the worker have already been logged there, so one failure writes two
                ' log entries before it is wrapped.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding multiple LinkSourceDocumentToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Adds one link per listed document to the given entity. All links use the same parent
        ''' entity and level, and they are saved in a single SaveChanges on the context passed in.
        ''' </summary>
        Private Shared Sub DoAddLinkSourceDocumentsToEntity(strConnectionUrl As String, objEntityID As Guid, lstSourceDocuments As List(Of Domain.SourceDocument), objParentEntityID As Guid, intLevel As Integer, ByVal objContext As Domain.emSpecification)
            Dim objEntity As Domain.Entity

            Try
                ' Include loads the existing links so the checks below compare against
                ' them. First throws if the entity does not exist.
                objEntity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).Include("LinkEntityToSourceDocuments").First()

                For Each objSourceDocument In lstSourceDocuments
                    ' FirstOrDefault means a source document that is absent from the store yields
                    ' Nothing and is skipped, instead of failing the whole batch.
                    Dim objDbSourceDoc = objContext.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceDocument.SourceID)).FirstOrDefault()
                    ' A document is linked only if it exists and the entity has no link to that
                    ' SourceID yet, including links added earlier in this loop. Example: the list
                    ' is A, B, A, C, the entity already links B, and C is not in the store. A is
                    ' added once, while the second A, B and C are skipped, leaving one new row.
                    If objDbSourceDoc IsNot Nothing AndAlso Not objEntity.LinkEntityToSourceDocuments.Any(Function(l) l.SourceID = objSourceDocument.SourceID) Then
                        Dim objLinkSourceDocumentToEntity As New Domain.LinkEntityToSourceDocument With {.SourceID = objSourceDocument.SourceID, _
                            .EntityID = objEntityID, .ParentEntityID = objParentEntityID, .Level = intLevel}
                        ' The link refers to the document instance loaded by this context rather
                        ' than the caller's object, so it points at a document the context already
                        ' tracks.
                        objLinkSourceDocumentToEntity.SourceDocument = objDbSourceDoc
                        If Not objEntity.LinkEntityToSourceDocuments.Contains(objLinkSourceDocumentToEntity) Then
                            objEntity.LinkEntityToSourceDocuments.Add(objLinkSourceDocumentToEntity)
                        End If
                    End If
                Next

                ' There is one save for the whole batch. If the list is empty or every item is
                ' skipped, SaveChanges is still called, with no new links.
                objContext.SaveChanges(strConnectionUrl, True)
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                ' A bare Throw keeps the original stack trace, and wrapping is left to the public
                ' caller.
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Deletes by key: only EntityID and SourceID of the passed link are read. The row is
        ''' reloaded in this context because DeleteObject needs an object that the context tracks.
        ''' First throws when no such link exists.
        ''' </summary>
        Public Shared Sub RemoveLinkSourceDocumentToEntity(strConnectionUrl As String, objLinkSourceDocumentToEntity As Domain.LinkEntityToSourceDocument)
            Dim linkSourceDocumentToEntity As Domain.LinkEntityToSourceDocument

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    linkSourceDocumentToEntity = context.LinkEntityToSourceDocuments.Where("it.EntityID = @EntityID AND it.SourceID = @SourceID", _
                                              New ObjectParameter("EntityID", objLinkSourceDocumentToEntity.EntityID), _
                                              New ObjectParameter("SourceID", objLinkSourceDocumentToEntity.SourceID)).First()

                    context.DeleteObject(linkSourceDocumentToEntity)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing LinkSourceDocumentToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Performs the same delete as the overload above, but takes the two key values directly.
        ''' </summary>
        Public Shared Sub RemoveLinkSourceDocumentToEntity(strConnectionUrl As String, objEntityID As Guid, objSourceID As Guid)
            Dim linkSourceDocumentToEntity As Domain.LinkEntityToSourceDocument

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    linkSourceDocumentToEntity = context.LinkEntityToSourceDocuments.Where("it.EntityID = @EntityID AND it.SourceID = @SourceID", _
                                              New ObjectParameter("EntityID", objEntityID), _
                                              New ObjectParameter("SourceID", objSourceID)).First()

                    context.DeleteObject(linkSourceDocumentToEntity)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing LinkSourceDocumentToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' The row is loaded first because ApplyCurrentValues copies the passed object's scalar
        ''' values onto an entity already tracked under the same key, and throws if there is none.
        ''' The loaded reference is not used again. Navigation properties of the passed object are
        ''' not copied.
        ''' </summary>
        Public Shared Sub UpdateLinkSourceDocumentToEntity(strConnectionUrl As String, objLinkSourceDocumentToEntity As Domain.LinkEntityToSourceDocument)
            Dim linkSourceDocumentToEntity As Domain.LinkEntityToSourceDocument

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    linkSourceDocumentToEntity = context.LinkEntityToSourceDocuments.Where("it.EntityID = @EntityID AND it.SourceID = @SourceID", _
                                              New ObjectParameter("EntityID", objLinkSourceDocumentToEntity.EntityID), _
                                              New ObjectParameter("SourceID", objLinkSourceDocumentToEntity.SourceID)).First()

                    context.ApplyCurrentValues("LinkEntityToSourceDocuments", objLinkSourceDocumentToEntity)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating LinkSourceDocumentToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the single link for the entity and source pair. First throws when the pair is
        ''' absent, so callers get a LorviVanException rather than Nothing. Only the link row itself
        ''' is queried, with nothing included.
        ''' </summary>
        Public Shared Function GetLinkSourceDocumentToEntityByID(strConnectionUrl As String, objEntityID As Guid, objSourceID As Guid) As Domain.LinkEntityToSourceDocument
            Dim objReturn As Domain.LinkEntityToSourceDocument

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    objReturn = context.LinkEntityToSourceDocuments.Where("it.EntityID = @EntityID AND it.SourceID = @SourceID", New ObjectParameter("EntityID", objEntityID), New ObjectParameter("SourceID", objSourceID)).First()

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkSourceDocumentToEntity by id", ex)
            End Try

            Return objReturn
        End Function

        ''' <summary>
        ''' Unlike the single-item lookup, no match gives an empty list, not an error.
        ''' </summary>
        Public Shared Function GetLinkSourceDocumentToEntityBySourceID(strConnectionUrl As String, objSourceID As Guid) As List(Of Domain.LinkEntityToSourceDocument)
            Dim objReturn As List(Of Domain.LinkEntityToSourceDocument)

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    objReturn = context.LinkEntityToSourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceID)).ToList()

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkSourceDocumentToEntity by SourceDocument id", ex)
            End Try

            Return objReturn
        End Function

        ''' <summary>
        ''' Lists every link of one entity, across all parents and levels, and returns an empty list
        ''' when there are none.
        ''' </summary>
        Public Shared Function GetLinkSourceDocumentToEntityByEntityID(strConnectionUrl As String, objEntityID As Guid) As List(Of Domain.LinkEntityToSourceDocument)
            Dim objReturn As List(Of Domain.LinkEntityToSourceDocument)

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    objReturn = context.LinkEntityToSourceDocuments.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).ToList()

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkSourceDocumentToEntity by Entity id", ex)
            End Try

            Return objReturn
        End Function
    End Class
End Namespace
