' Provides create, read, update and delete operations for labels, each as a shared method that
' opens its own object context from the connection string, does its work and disposes the context
' before returning. Lookups by ID use an Entity SQL filter on LabelID followed by First, so an
' absent label throws inside the Try. Every failure is logged and rethrown as a LorviVanException
' that wraps the original error. No state is kept between calls.
Imports LorviVan.Domain
Namespace Repositories
    Public MustInherit Class LabelRepository

#Region "Public Methods"
        ''' <summary>
        ''' Inserts the passed label as a new row, so its LabelID must not already exist in the
        ''' store. The caller's object becomes tracked by this short-lived context and is committed
        ''' by the save.
        ''' </summary>
        Public Shared Sub AddLabel(ByVal strConnectionUrl As String, ByVal objLabel As Label)
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    context.AddToLabels(objLabel)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                ' Logs the inner message before wrapping, so the error is recorded even if the
                ' caller swallows the LorviVanException.
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error adding label", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only LabelID is read from the passed label; the stored row is reloaded in this context
        ''' and deleted. First throws when no label has that ID, which reaches the caller as
        ''' LorviVanException.
        ''' </summary>
        Public Shared Sub RemoveLabel(ByVal strConnectionUrl As String, ByVal objLabel As Label)
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objCurrentLabel = context.Labels.Where("it.LabelID = @id", New System.Data.Objects.ObjectParameter("id", objLabel.LabelID)).First()
                    context.DeleteObject(objCurrentLabel)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error removing label", ex)
            End Try
        End Sub
        ''' <summary>
        ''' Deletes by ID alone, and also detaches the label from the entities it is linked to in
        ''' the same save.
        ''' </summary>
        Public Shared Sub RemoveLabel(ByVal strConnectionUrl As String, ByVal objLabelID As Guid)
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Include loads the LinkLabelToEntities collection with the label; without it,
                    ' the Clear below would act on an empty, unloaded collection and leave those
                    ' relationships in place when the label is deleted.
                    Dim objCurrentLabel = context.Labels.Where("it.LabelID = @id", New System.Data.Objects.ObjectParameter("id", objLabelID)).Include("LinkLabelToEntities").First()
                    objCurrentLabel.LinkLabelToEntities.Clear()
                    context.DeleteObject(objCurrentLabel)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error removing Label", ex)
            End Try
        End Sub

        Public Shared Sub UpdateLabel(ByVal strConnectionUrl As String, ByVal objLabel As Label)
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loading the stored row matters even though the variable is not read again:
                    ' ApplyCurrentValues only copies values onto an entity with the same key that
                    ' the context is already tracking, and throws if none is tracked.
                    Dim objCurrentLabel = context.Labels.Where("it.LabelID = @id", New System.Data.Objects.ObjectParameter("id", objLabel.LabelID)).First()
                    ' Copies the scalar property values of the passed label onto the tracked row,
                    ' so the save writes every changed column; the key itself cannot be changed
                    ' this way.
                    context.ApplyCurrentValues(Of Label)("Labels", objLabel)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error updating label", ex)
            End Try
        End Sub

        Public Shared Function GetLabelByID(ByVal strConnectionUrl As String, ByVal objID As System.Guid) As Domain.Label
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The Return value is fully materialised by First before the Using block
                    ' disposes the context, so the caller gets a detached label.
                    Return context.Labels.Where("it.LabelID = @id", New System.Data.Objects.ObjectParameter("id", objID)).First()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error getting label by id", ex)
            End Try
        End Function


        Public Shared Function GetLabels(ByVal strConnectionUrl As String) As List(Of Domain.Label)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList runs the query before disposal; labels come newest first, and an
                    ' empty table yields an empty list rather than an error.
                    Return context.Labels.OrderByDescending(Function(l) l.DateCreated).ToList()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error getting labels", ex)
            End Try
        End Function


#End Region

    End Class
End Namespace
