' Static data-access routines add, conditionally add, remove, update and read SourceDocument
' entities, each through an emSpecification context obtained from
' ConnectionFactory.GetObjectContext for the given connection string. Rows are matched by SourceID
' through an Entity SQL filter with a named parameter. Every public method logs a failure and
' rethrows it wrapped in LorviVanException. The batch add can run on a caller-supplied context and
' hands the lookup-then-add loop to a private worker. Remove and update load the stored row first
' and do nothing when it is absent.
Imports LorviVan.Domain
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Namespace Repositories
    ''' <summary>
    ''' Declared MustInherit and holding only Shared members, so it serves as a container for these
    ''' routines rather than being instantiated.
    ''' </summary>
    Public MustInherit Class SourceDocumentRepository
#Region " Add "
        Public Shared Sub AddSourceDocument(ByVal strConnectionUrl As String, ByVal objSourceDocument As SourceDocument)
            Try
                ' The Using block disposes the context whether or not SaveChanges succeeds.
                Using emSpecification As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    emSpecification.AddToSourceDocuments(objSourceDocument)
                    emSpecification.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding source document", ex)
            End Try
        End Sub
        ''' <summary>
        ''' A context passed in stays owned by the caller and is not disposed here. With Nothing, a
        ''' context is created for this call and disposed at its end. Failures are logged and
        ''' wrapped in an LorviVanException.
        ''' </summary>
        Public Shared Sub AddSourceDocumentsIfNotExist(ByVal strConnectionUrl As String, ByVal lstSourceDocument As List(Of SourceDocument), ByVal objContext As emSpecification)
            Try
                If (objContext Is Nothing) Then
                    Using emSpecification As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                        DoAddSourceDocumentsIfNotExist(strConnectionUrl, lstSourceDocument, emSpecification)
                    End Using
                Else
                    ' Passing the caller's context lets this batch share tracked entities and
                    ' pending changes with the caller's other work in that context.
                    DoAddSourceDocumentsIfNotExist(strConnectionUrl, lstSourceDocument, objContext)
                End If
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding multiple source documents", ex)
            End Try
        End Sub

        Private Shared Sub DoAddSourceDocumentsIfNotExist(ByVal strConnectionUrl As String, ByVal lstSourceDocument As List(Of SourceDocument), ByVal objContext As emSpecification)
            Try
                Dim objFoundDoc As SourceDocument
                For Each doc As SourceDocument In lstSourceDocument
                    ' The filter runs as a query against the store, so only rows already saved
                    ' count as existing; two list items with the same SourceID that are both
                    ' absent from the store are both added.
                    objFoundDoc = objContext.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", doc.SourceID)).FirstOrDefault()
                    If objFoundDoc Is Nothing Then
                        objContext.AddToSourceDocuments(doc)
                    End If
                Next
                ' One save covers the whole batch and still runs for an empty list, when nothing
                ' has been added.
                objContext.SaveChanges(strConnectionUrl, True)
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                ' A bare Throw keeps the original stack trace; the public caller then logs the
                ' error a second time and wraps it.
                Throw
            End Try
        End Sub
#End Region
#Region " Remove "
        Public Shared Sub RemoveSourceDocument(ByVal strConnectionUrl As String, ByVal objSourceDocument As SourceDocument)
            Dim emSpecification As emSpecification
            Dim objSourceDocumentToRemove As SourceDocument

            Try
                ' Assigned before the inner Try, so if GetObjectContext throws there is no context
                ' yet and the Finally block is never entered.
                emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Try
                    objSourceDocumentToRemove = emSpecification.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceDocument.SourceID)).FirstOrDefault()
                    ' A SourceID with no stored row is a silent no-op: nothing is deleted, saved
                    ' or thrown.
                    If objSourceDocumentToRemove IsNot Nothing Then
                        emSpecification.DeleteObject(objSourceDocumentToRemove)
                        emSpecification.SaveChanges(strConnectionUrl, True)
                    End If
                Finally
                    If (emSpecification IsNot Nothing) Then
                        emSpecification.Dispose()
                    End If
                End Try
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing source document", ex)
            End Try
        End Sub
#End Region
#Region " Update "
        Public Shared Sub UpdateSourceDocument(ByVal strConnectionUrl As String, ByVal objSourceDocument As SourceDocument)
            Dim emSpecification As emSpecification
            Dim objSourceDocumentToUpdate As SourceDocument

            Try
                emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Try
                    objSourceDocumentToUpdate = emSpecification.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objSourceDocument.SourceID)).FirstOrDefault()
                    ' When no stored row matches, the update is skipped without error.
                    If objSourceDocumentToUpdate IsNot Nothing Then
                        ' ApplyCurrentValues copies the passed object's scalar values onto the
                        ' tracked entity with the same key in the SourceDocuments set, which is
                        ' why the row is loaded first; without that load no tracked entity would
                        ' match.
                        emSpecification.ApplyCurrentValues("SourceDocuments", objSourceDocument)
                        emSpecification.SaveChanges(strConnectionUrl, True)
                    End If
                Finally
                    If (emSpecification IsNot Nothing) Then
                        emSpecification.Dispose()
                    End If
                End Try
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating source document", ex)
            End Try
        End Sub
#End Region
#Region " Getters "
        Public Shared Function GetSourceDocumentByID(ByVal strConnectionUrl As String, ByVal objID As System.Guid) As SourceDocument
            Try
                Using emSpecification As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' FirstOrDefault runs the query before the context is disposed and returns
                    ' Nothing when no row has this SourceID.
                    Return emSpecification.SourceDocuments.Where("it.SourceID = @id", New ObjectParameter("id", objID)).FirstOrDefault()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting source document by id", ex)
            End Try
        End Function

        Public Shared Function GetSourceDocuments(ByVal strConnectionUrl As String) _
            As List(Of LorviVan.Domain.SourceDocument)
            Try
                Using emSpecification As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList materializes every row before the Using block disposes the context.
                    Return emSpecification.SourceDocuments.ToList()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting source document", ex)
            End Try
        End Function
#End Region
#Region " Delete "
#End Region
#Region " Related "
#End Region
    End Class
End Namespace
