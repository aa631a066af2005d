' Static routines remove, update and read Space entities through an emSpecification context from
' ConnectionFactory.GetObjectContext, matching rows by SpaceID. Unlike the source-document
' routines, lookups here use First, so a missing SpaceID on remove, update or single read raises
' an error that reaches the caller logged and wrapped in LorviVanException. Reads order by
' SortOrder, and the full list is returned without change tracking.
Imports LorviVan.Domain
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Data.EntityClient
Imports System.Data.Common

Namespace Repositories
    ''' <summary>
    ''' Declared MustInherit with only Shared members, so it is used as a container for these
    ''' routines rather than instantiated.
    ''' </summary>
    Public MustInherit Class SpaceRepository
#Region " Add "
#End Region
#Region " Remove "
        Public Shared Sub RemoveSpace(ByVal strConnectionUrl As String, ByVal objSpaceID As Guid)
            Dim emSpecification As emSpecification
            Dim objSpaceToRemove As Space

            Try
                ' Assigned before the inner Try, so a failure creating the context skips the
                ' Finally and goes straight to the outer Catch.
                emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Try
                    ' If no space has this ID, First throws, and the caller sees an
                    ' LorviVanException.
                    objSpaceToRemove = emSpecification.Spaces.Where("it.SpaceID = @id", New ObjectParameter("id", objSpaceID)).First()
                    emSpecification.DeleteObject(objSpaceToRemove)
                    ' The deleted entity is the one loaded in this context, not a caller-supplied
                    ' object, and the deletion is saved at once.
                    emSpecification.SaveChanges(strConnectionUrl, True)
                Finally
                    If (emSpecification IsNot Nothing) Then
                        emSpecification.Dispose()
                    End If
                End Try
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing space", ex)
            End Try
        End Sub
#End Region
#Region " Update "
        Public Shared Sub UpdateSpace(ByVal strConnectionUrl As String, ByVal objSpace As Space)
            Dim emSpecification As emSpecification
            Dim objSpaceToUpdate As Space

            Try
                emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Try
                    ' First throws when no space has this ID, so a missing row ends as
                    ' LorviVanException rather than a skipped update; loading the row also gives
                    ' ApplyCurrentValues a tracked entity with the same key to copy objSpace's
                    ' scalar values onto.
                    objSpaceToUpdate = emSpecification.Spaces.Where("it.SpaceID = @id", New ObjectParameter("id", objSpace.SpaceID)).First()
                    emSpecification.ApplyCurrentValues("Spaces", objSpace)
                    emSpecification.SaveChanges(strConnectionUrl, True)
                Finally
                    ' Disposes the context on success and failure alike; the outer Catch then logs
                    ' and wraps any error.
                    If (emSpecification IsNot Nothing) Then
                        emSpecification.Dispose()
                    End If
                End Try
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating space", ex)
            End Try
        End Sub
#End Region
#Region " Getters "
        Public Shared Function GetSpaceByID(ByVal strConnectionUrl As String, ByVal objID As System.Guid) As Space
            Try
                Using emSpecification As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when no space has this ID, so the caller gets a
                    ' LorviVanException instead of Nothing.
                    Return emSpecification.Spaces.Where("it.SpaceID = @id", New ObjectParameter("id", objID)).OrderBy("it.SortOrder").First()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting space by id", ex)
            End Try
        End Function

        Public Shared Function GetSpaces(ByVal strConnectionUrl As String) _
            As List(Of LorviVan.Domain.Space)
            Try
                Using emSpecification As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' MergeOption.NoTracking returns entities the context does not track, and
                    ' ToList materializes them in ascending SortOrder before the context is
                    ' disposed.
                    Return emSpecification.Spaces.OrderBy("it.SortOrder").Execute(MergeOption.NoTracking).ToList()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting space by id", ex)
            End Try
        End Function
#End Region
#Region " Delete "
#End Region
#Region " Related "
#End Region
    End Class
End Namespace
