' Adds, removes, updates and lists the link rows that tie an entity to a selection mode, keyed by
' the pair EntityID and SelectionModeID. Each method opens its own emSpecification context from
' the connection string and disposes it at the end of a Using block, so nothing is shared between
' calls. Removal and update reload the stored row by its key pair before changing it, and every
' failure is logged and rethrown wrapped in LorviVanException.
Imports System.Data.Objects
Imports LorviVan.Domain
Imports QUAVOVEXLogging.Logging

Namespace Repositories
    ''' <summary>
    ''' MustInherit with only Shared members, so it is used through the class name rather than
    ''' instantiated directly.
    ''' </summary>
    Public MustInherit Class LinkEntityToSelectionModeRepository

        ''' <summary>
        ''' Add a new LinkEntityToSelectionMode to the database
        ''' </summary>
        Public Shared Sub AddLinkEntityToSelectionMode(strConnectionUrl As String, objEntityID As Guid, objLinkEntityToSelectionMode As LinkEntityToSelectionMode)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when no entity has this ID, and the exception is logged and
                    ' rethrown as LorviVanException. Adding the link to the tracked entity's
                    ' collection attaches it, so SaveChanges inserts it.
                    Dim objEntity = context.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).First()
                    objEntity.LinkEntityToSelectionModes.Add(objLinkEntityToSelectionMode)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error adding LinkEntityToSelectionMode", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Remove a LinkEntityToSelectionMode from the database
        ''' </summary>
        Public Shared Sub RemoveLinkEntityToSelectionMode(strConnectionUrl As String, objLinkEntityToSelectionMode As LinkEntityToSelectionMode)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Only the key pair of the argument is used; the tracked copy loaded here is
                    ' what DeleteObject removes, and a missing pair makes First throw, so nothing
                    ' is deleted.
                    Dim objLink = context.LinkEntityToSelectionModes.Where("it.SelectionModeID = @selectionModeID AND it.EntityID = @entityID",
                                                                          New ObjectParameter("selectionModeID", objLinkEntityToSelectionMode.SelectionModeID),
                                                                          New ObjectParameter("entityID", objLinkEntityToSelectionMode.EntityID)).First()
                    context.DeleteObject(objLink)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error removing LinkEntityToSelectionMode", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Update the database with a modified object
        ''' </summary>
        Public Shared Sub UpdateLinkEntityToSelectionMode(strConnectionUrl As String, objLinkEntityToSelectionMode As LinkEntityToSelectionMode)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objLink = context.LinkEntityToSelectionModes.Where("it.SelectionModeID = @selectionModeID AND it.EntityID = @entityID",
                                                                          New ObjectParameter("selectionModeID", objLinkEntityToSelectionMode.SelectionModeID),
                                                                          New ObjectParameter("entityID", objLinkEntityToSelectionMode.EntityID)).First()
                    ' Only SelectionModeType is copied onto the tracked row, so any other property
                    ' changed on the argument is not saved; the key pair serves only to pick the
                    ' row.
                    objLink.SelectionModeType = objLinkEntityToSelectionMode.SelectionModeType
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error updating LinkEntityToSelectionMode", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Get list of LinkEntityToSelectionMode by entity ID
        ''' </summary>
        ''' <returns>List of LinkEntityToSelectionMode</returns>
        Public Shared Function GetLinkEntityToSelectionModeByEntityID(strConnectionUrl As String, objEntityID As Guid) As List(Of LinkEntityToSelectionMode)
            Try
                Using Context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList runs the query while the context is still open; an entity without
                    ' links yields an empty list rather than an error.
                    Return Context.LinkEntityToSelectionModes.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).ToList()
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error getting LinkEntityToSelectionMode by id", Ex)
            End Try
        End Function

        ''' <summary>
        ''' Get list of LinkEntityToSelectionMode by selection mode ID
        ''' </summary>
        ''' <returns>List of LinkEntityToSelectionMode</returns>
        Public Shared Function GetLinkEntityToSelectionModeBySelectionModeID(strConnectionUrl As String, objSelectionModeID As String) As List(Of LinkEntityToSelectionMode)
            Try
                Using Context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The selection mode key is passed as a String, unlike the Guid entity key,
                    ' and is bound as such to the Entity SQL parameter.
                    Return Context.LinkEntityToSelectionModes.Where("it.SelectionModeID = @id", New ObjectParameter("id", objSelectionModeID)).ToList()
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error getting LinkEntityToSelectionMode by id", Ex)
            End Try
        End Function

    End Class
End Namespace
