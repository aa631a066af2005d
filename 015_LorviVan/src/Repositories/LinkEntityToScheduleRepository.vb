' Stores, changes, removes and looks up the link rows that tie an entity to a schedule, each row
' keyed by the pair EntityID and ScheduleID. Every method opens its own emSpecification context
' from the connection string and disposes it at the end of a Using block, so no tracked objects or
' state carry over between calls, and each call saves at most once. Inserts hang the new link off
' the loaded entity, while deletes and updates first reload the stored row by its key pair. All
' failures are logged and rethrown wrapped in LorviVanException.
Imports System.Data.Objects
Imports LorviVan.Domain
Imports QUAVOVEXLogging.Logging

Namespace Repositories
    ''' <summary>
    ''' Declared MustInherit and holding only Shared methods, so it is used through the class name
    ''' rather than instantiated directly.
    ''' </summary>
    Public MustInherit Class LinkEntityToScheduleRepository

        ''' <summary>
        ''' Add a new LinkEntityToSchedule to the database
        ''' </summary>
        Public Shared Sub AddLinkEntityToSchedule(strConnectionUrl As String, objEntityID As Guid, objScheduleID As Guid, objLinkEntityToSchedule As LinkEntityToSchedule)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Both parents are loaded through this same context; First throws when no row
                    ' matches, so a missing entity or schedule stops the call before anything is
                    ' saved.
                    Dim objEntity = context.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).First()
                    Dim objSchedule = context.Schedules.Where("it.ScheduleID = @id", New ObjectParameter("id", objScheduleID)).First()
                    ' Pointing the link at the tracked schedule and adding it to the tracked
                    ' entity's collection attaches it to the context as a new object, which is
                    ' what makes SaveChanges insert it; the link's own EntityID and ScheduleID
                    ' fields are not read here, only the two Guid arguments.
                    objLinkEntityToSchedule.Schedule = objSchedule
                    objEntity.LinkEntityToSchedules.Add(objLinkEntityToSchedule)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                ' Every failure, including a missing row, is logged at Error severity and rethrown
                ' as LorviVanException with the original as the inner exception.
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error adding LinkEntityToSchedule", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Add a range of LinkEntityToSchedule to the database
        ''' </summary>
        Public Shared Sub AddRangeOfLinkEntityToSchedule(strConnectionUrl As String, objLinkEntityToSchedule() As LinkEntityToSchedule)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Every item is resolved and attached first, and a single SaveChanges follows
                    ' the loop, so if any item names a missing entity or schedule, First throws
                    ' before saving and none of the range is stored. An empty array reaches
                    ' SaveChanges with nothing to insert; a Nothing array fails in For Each and is
                    ' wrapped like any other error.
                    For Each l As LinkEntityToSchedule In objLinkEntityToSchedule
                        Dim objEntity = context.Entities.Where("it.EntityID = @id", New ObjectParameter("id", l.EntityID)).First()
                        Dim objSchedule = context.Schedules.Where("it.ScheduleID = @id", New ObjectParameter("id", l.ScheduleID)).First()
                        l.Schedule = objSchedule
                        ' Unlike the single add, the range reads each item's own EntityID and
                        ' ScheduleID and sets both navigation properties before adding the item to
                        ' the entity's collection.
                        l.Entity = objEntity
                        objEntity.LinkEntityToSchedules.Add(l)
                    Next
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error adding range of LinkEntityToSchedule", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Remove a LinkEntityToSchedule from the database
        ''' </summary>
        Public Shared Sub RemoveLinkEntityToSchedule(strConnectionUrl As String, objLinkEntityToSchedule As LinkEntityToSchedule)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The argument supplies only the key pair; the row actually deleted is the
                    ' copy loaded here, because DeleteObject works on objects tracked by this
                    ' context.
                    Dim objLink = context.LinkEntityToSchedules.Where("it.EntityID = @entityID AND it.ScheduleID = @scheduleID",
                                                                     New ObjectParameter("entityID", objLinkEntityToSchedule.EntityID),
                                                                     New ObjectParameter("scheduleID", objLinkEntityToSchedule.ScheduleID)).First()
                    context.DeleteObject(objLink)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error removing LinkEntityToSchedule", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Remove a LinkEntityToSchedule from the database
        ''' </summary>
        Public Shared Sub RemoveLinkEntityToSchedule(strConnectionUrl As String, objEntityID As Guid, objScheduleID As Guid)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Same as the overload above, but the key pair comes straight from the two
                    ' Guids; a pair with no row makes First throw, so nothing is deleted.
                    Dim objLink = context.LinkEntityToSchedules.Where("it.EntityID = @entityID AND it.ScheduleID = @scheduleID",
                                                                     New ObjectParameter("entityID", objEntityID),
                                                                     New ObjectParameter("scheduleID", objScheduleID)).First()
                    context.DeleteObject(objLink)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error removing LinkLabelToEntity", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Update the database with a modified object
        ''' </summary>
        Public Shared Sub UpdateLinkEntityToSchedule(strConnectionUrl As String, objLinkEntityToSchedule As LinkEntityToSchedule)
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loading the stored row puts it under this context's tracking, which
                    ' ApplyCurrentValues needs: it finds the tracked object with the same key in
                    ' the LinkEntityToSchedules set and copies the argument's scalar values onto
                    ' it, so SaveChanges writes the differences. If no row matches, First throws
                    ' before any copy.
                    Dim objLink = context.LinkEntityToSchedules.Where("it.EntityID = @entityID AND it.ScheduleID = @scheduleID",
                                                                     New ObjectParameter("entityID", objLinkEntityToSchedule.EntityID),
                                                                     New ObjectParameter("scheduleID", objLinkEntityToSchedule.ScheduleID)).First()
                    context.ApplyCurrentValues("LinkEntityToSchedules", objLinkEntityToSchedule)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error updating LinkEntityToSchedule", Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Get a single LinkEntityToSchedule by ID
        ''' </summary>
        Public Shared Function GetLinkEntityToScheduleByID(strConnectionUrl As String, objEntityID As Guid, objScheduleID As Guid) As LinkEntityToSchedule
            Try
                Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when the pair has no row, so callers get a LorviVanException
                    ' rather than Nothing; the query runs before the context is disposed at End
                    ' Using.
                    Return context.LinkEntityToSchedules.Where("it.EntityID = @entityID AND it.ScheduleID = @scheduleID",
                                                                     New ObjectParameter("entityID", objEntityID),
                                                                     New ObjectParameter("scheduleID", objScheduleID)).First()
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error getting LinkEntityToSchedule by id", Ex)
            End Try
        End Function

        ''' <summary>
        ''' Get list of LinkEntityToSchedule by schedule ID
        ''' </summary>
        ''' <returns>List of LinkEntityToSchedule</returns>
        Public Shared Function GetLinkEntityToScheduleByScheduleID(strConnectionUrl As String, objScheduleID As Guid) As List(Of LinkEntityToSchedule)
            Try
                Using Context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList runs the query while the context is still open; a schedule with no
                    ' links gives an empty list, not an error.
                    Return Context.LinkEntityToSchedules.Where("it.ScheduleID = @id", New ObjectParameter("id", objScheduleID)).ToList()
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error getting LinkEntityToSchedule by schedule id", Ex)
            End Try
        End Function

        ''' <summary>
        ''' Get list of LinkEntityToSchedule by schedule ID and a list of entity IDs
        ''' </summary>
        ''' <returns>List of LinkEntityToSchedule</returns>
        Public Shared Function GetLinkEntityToScheduleByScheduleAndEntityIDs(strConnectionUrl As String, objScheduleID As Guid, lstEntityIDs As List(Of Guid)) As List(Of LinkEntityToSchedule)
            ' Created outside the Try and returned only after the Using block ends, so the context
            ' is already disposed when the caller receives the list.
            Dim lstLinks As New List(Of LinkEntityToSchedule)
            Try
                Using Context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' One query runs per entity ID; pairs with no row are skipped by
                    ' FirstOrDefault, and results keep the order of lstEntityIDs. For IDs [A, B,
                    ' A] where only A is linked, the context returns the same tracked row twice,
                    ' giving [linkA, linkA]. An empty list gives an empty result without any
                    ' query; Nothing fails in For Each and is wrapped.
                    For Each eid As Guid In lstEntityIDs
                        Dim objEntity = Context.LinkEntityToSchedules.Where("it.ScheduleID = @id And it.EntityID = @eid",
                                                                            New ObjectParameter("id", objScheduleID),
                                                                            New ObjectParameter("eid", eid)).FirstOrDefault()
                        If objEntity IsNot Nothing Then
                            lstLinks.Add(objEntity)
                        End If
                    Next
                End Using
                Return lstLinks
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error getting LinkEntityToSchedule by schedule id", Ex)
            End Try
        End Function

        ''' <summary>
        ''' Get list of LinkEntityToSchedule by entity ID
        ''' </summary>
        ''' <returns>List of LinkEntityToSchedule</returns>
        Public Shared Function GetLinkEntityToScheduleByEntityID(strConnectionUrl As String, objEntityID As Guid) As List(Of LinkEntityToSchedule)
            Try
                Using Context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Same pattern as the schedule lookup, filtered on the entity side of the key
                    ' pair.
                    Return Context.LinkEntityToSchedules.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).ToList()
                End Using
            Catch Ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + Ex.Message)
                Throw New LorviVanException("Error getting LinkEntityToSchedule by entity id", Ex)
            End Try
        End Function
    End Class
End Namespace
