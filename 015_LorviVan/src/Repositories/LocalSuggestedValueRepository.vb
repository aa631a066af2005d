' Stores suggested values keyed by the pair KeywordID and Type, adding, deleting, updating or
' fetching one row per call. Each method opens and disposes its own object context. Delete and
' update first load the tracked row for that pair so the context can act on it. Failures are
' logged by message and rethrown wrapped in a LorviVanException.
Imports System.Data.Objects
Imports QUAVOVEXLogging

Namespace Repositories
    Public MustInherit Class LocalSuggestedValueRepository

        ''' <summary>
        ''' Inserts the caller's object as a new row, and no lookup for an existing row with the
        ''' same KeywordID and Type precedes it.
        ''' </summary>
        Public Shared Sub Add(strConnectionUrl As String, objItem As Domain.LocalSuggestedValue)
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    context.AddToLocalSuggestedValues(objItem)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding suggested value", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only KeywordId and Type of objItem are read, and the row matching both is loaded and
        ''' deleted. First throws when the pair is absent, so removing a missing value fails instead
        ''' of doing nothing.
        ''' </summary>
        Public Shared Sub Remove(strConnectionUrl As String, objItem As Domain.LocalSuggestedValue)
            Dim suggestedValue As Domain.LocalSuggestedValue

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    suggestedValue = context.LocalSuggestedValues.Where("it.KeywordID = @keywordId AND it.Type = @type", _
                                              New ObjectParameter("keywordId", objItem.KeywordId), _
                                              New ObjectParameter("type", objItem.Type)).First()

                    context.DeleteObject(suggestedValue)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing suggested value", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Loading the row lets ApplyCurrentValues find a tracked entity with the same key to copy
        ''' objItem's values onto. Without that load the call throws. The loaded reference itself is
        ''' not used afterwards.
        ''' </summary>
        Public Shared Sub Update(strConnectionUrl As String, objItem As Domain.LocalSuggestedValue)
            Dim suggestedValue As Domain.LocalSuggestedValue

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    suggestedValue = context.LocalSuggestedValues.Where("it.KeywordID = @keywordId AND it.Type = @type", _
                         New ObjectParameter("keywordId", objItem.KeywordId), _
                         New ObjectParameter("type", objItem.Type)).First()

                    context.ApplyCurrentValues("LocalSuggestedValues", objItem)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating suggested value", ex)
            End Try
        End Sub

        ''' <summary>
        ''' objID is matched against KeywordID and combined with intType. A missing pair throws
        ''' rather than returning Nothing.
        ''' </summary>
        Public Shared Function GetByID(strConnectionUrl As String, objID As Guid, intType As Integer) As Domain.LocalSuggestedValue
            Dim objReturn As Domain.LocalSuggestedValue

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    objReturn = context.LocalSuggestedValues.Where("it.KeywordID = @keywordId AND it.Type = @type", New ObjectParameter("keywordId", objID), New ObjectParameter("type", intType)).First()

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting suggested value by id", ex)
            End Try

            Return objReturn
        End Function

    End Class
End Namespace
