Imports System.Data.Objects
Imports LorviVan.Domain
Imports LorviVan.LorviVanException
Imports QUAVOVEXLogging.Logging

Namespace Repositories
''' <summary>
''' This is the class for managing schedules 
''' </summary>
''' <remarks>This class is thread safe</remarks>
Public MustInherit Class ScheduleRepository


#Region " Basic CRUD functionality "

    ''' <summary>
    ''' Adds a schedule to the specification model
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objSchedule">The schedule to add</param>
    Public Shared Sub Add(ByVal strConnectionUrl As String, _
                                ByVal objSchedule As LorviVan.Domain.Schedule)

        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                context.AddToSchedules(objSchedule)

                context.SaveChanges(strConnectionUrl, True)
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding Schedule", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Removes a schedule based on the schedule's ID
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objSchedule">The schedule to remove</param>
    Public Shared Sub Remove(ByVal strConnectionUrl As String, _
                                     ByVal objSchedule As LorviVan.Domain.Schedule)

        Try

            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' Query - parameters need to be of type ObjectParameter

                Dim objScheduleDAL As LorviVan.Domain.Schedule = _
                    context.Schedules.Where("it.ScheduleID = @id", _
                         New ObjectParameter("id", objSchedule.ScheduleID)).First()

                ' Here we are clearing out the references to allow easy deletion
                If Not (objScheduleDAL.LinkEntityToSchedules.IsLoaded) Then objScheduleDAL.LinkEntityToSchedules.Load()
                ' The LinkEntityToSchedules collection is loaded before Clear so that every link
                ' is marked for removal, and these removals are saved together with the deletion.
                ' First above throws when the ID is unknown.
                objScheduleDAL.LinkEntityToSchedules.Clear()

                context.DeleteObject(objScheduleDAL)
                context.SaveChanges(strConnectionUrl, True)
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error removing Schedule", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Updates a schedule to the specification model
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objSchedule">The schedule to update</param>
    Public Shared Sub Update(ByVal strConnectionUrl As String, _
                                   ByVal objSchedule As LorviVan.Domain.Schedule)

        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' Query - parameters need to be of type ObjectParameter

                Dim objScheduleDAL As LorviVan.Domain.Schedule = _
                    context.Schedules.Where("it.ScheduleID = @id", _
                         New ObjectParameter("id", objSchedule.ScheduleID)).First()

                ' The query above brings the stored schedule into the context. ApplyCurrentValues
                ' then copies the scalar values of the passed-in schedule onto it, including the
                ' three lock fields. This means an update can overwrite a lock taken since the
                ' caller read the schedule.
                context.ApplyCurrentValues("Schedules", objSchedule)

                context.SaveChanges(strConnectionUrl, True)
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error updating Schedule", ex)
        End Try

        ' we don't return the object, since the ID should never change after creation
    End Sub

    ''' <summary>
    ''' Gets a schedule based on its id
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objID">The id of the schedule</param>
    Public Shared Function GetByID(ByVal strConnectionUrl As String, _
                                            ByVal objID As Guid) As LorviVan.Domain.Schedule

        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' First throws when no schedule has this ID, so a missing schedule ends as an
                ' LorviVanException and never as Nothing.
                Return context.Schedules.Where("it.ScheduleID = @id", _
                       New ObjectParameter("id", objID)).First()
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting Schedule by id", ex)
        End Try
    End Function

#End Region

#Region "Source Control Checkout / Checking..."

    ''' <summary>
    ''' Checks out a Schedule
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objScheduleDAL">The Schedule to checkout</param>
    ''' <param name="strLoggedInUserID">The user logged in</param>
    ''' <param name="strCurrentMachineName">The name of the current machine</param>
    Public Shared Function CheckoutSchedule(ByVal strConnectionUrl As String, _
                                            ByVal objScheduleDAL As LorviVan.Domain.Schedule, _
                                            ByVal strLoggedInUserID As String, _
                                            ByVal strCurrentMachineName As String) As LorviVan.Domain.Schedule
        Try
            ' An empty CheckedOutUserID means the schedule is free, so checking out with an empty
            ' user ID would leave the schedule looking unlocked. For that reason it is rejected
            ' before the database is touched.
            If String.IsNullOrEmpty(strLoggedInUserID) Then
                Throw New System.Exception("User ID is null")
            End If
            Dim dtCurrentDateTime As DateTime = DateTime.Now
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                Dim existingSchedule As LorviVan.Domain.Schedule = _
                    context.Schedules.Where("it.ScheduleID = @id", _
                    New ObjectParameter("id", objScheduleDAL.ScheduleID)).FirstOrDefault()


                If Not (existingSchedule Is Nothing) Then

                    ' If checked out by no one
                    If String.IsNullOrEmpty(existingSchedule.CheckedOutUserID) = True Then
                        ' A free schedule is taken by the calling user. The date is the time read
                        ' once before the query.
                        existingSchedule.CheckedOutUserID = strLoggedInUserID
                        existingSchedule.CheckedOutDate = dtCurrentDateTime
                        existingSchedule.CheckedOutMachine = strCurrentMachineName
                    ElseIf existingSchedule.CheckedOutUserID = strLoggedInUserID And _
                                                existingSchedule.CheckedOutMachine = strCurrentMachineName Then
                        '  If checked out by the logged in user, on the same machine
                        existingSchedule.CheckedOutDate = dtCurrentDateTime
                    End If

                    ' When another user or machine holds the schedule, neither branch changes it,
                    ' and the holder's user, date and machine are copied back here. The caller can
                    ' tell whether it got the lock by comparing CheckedOutUserID with its own ID.
                    ' If the schedule no longer exists, objScheduleDAL is returned unchanged.
                    objScheduleDAL.CheckedOutUserID = existingSchedule.CheckedOutUserID
                    objScheduleDAL.CheckedOutDate = existingSchedule.CheckedOutDate
                    objScheduleDAL.CheckedOutMachine = existingSchedule.CheckedOutMachine
                End If


                context.SaveChanges(strConnectionUrl, True)

                Return objScheduleDAL

            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error checking out Schedule", ex)
        End Try
    End Function

    ''' <summary>
    ''' Unchecks-out a schedule (release the lock)
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objScheduleDAL">The schedule to release</param>
    Public Shared Function UnCheckoutSchedule(ByVal strConnectionUrl As String, _
                                              ByVal objScheduleDAL As LorviVan.Domain.Schedule, _
                                             ByVal strLoggedInUserID As String, _
                                             ByVal strCurrentMachineName As String) As LorviVan.Domain.Schedule

        Try
            If String.IsNullOrEmpty(strLoggedInUserID) Then
                Throw New System.Exception("User ID is null")
            End If
            Dim dtCurrentDateTime As DateTime = DateTime.Now
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                Dim existingSchedule As LorviVan.Domain.Schedule = _
                    context.Schedules.Where("it.ScheduleID = @id", _
                    New ObjectParameter("id", objScheduleDAL.ScheduleID)).FirstOrDefault()


                If Not (existingSchedule Is Nothing) Then

                    ' Only the same user on the same machine can release the lock. In every other
                    ' case the stored schedule is left as it is, and objScheduleDAL is returned
                    ' with whatever lock fields the caller passed in.
                    If (existingSchedule.CheckedOutUserID = strLoggedInUserID And _
                                             existingSchedule.CheckedOutMachine = strCurrentMachineName) Then
                        ' All three lock fields go back to Nothing. CheckoutSchedule and
                        ' GetAllLockedSchedules both read this state as free.
                        existingSchedule.CheckedOutDate = Nothing
                        existingSchedule.CheckedOutUserID = Nothing
                        existingSchedule.CheckedOutMachine = Nothing

                        objScheduleDAL.CheckedOutUserID = existingSchedule.CheckedOutUserID
                        objScheduleDAL.CheckedOutDate = existingSchedule.CheckedOutDate
                        objScheduleDAL.CheckedOutMachine = existingSchedule.CheckedOutMachine
                    End If

                End If

                context.SaveChanges(strConnectionUrl, True)

                Return objScheduleDAL

            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error unchecking out schedule", ex)
        End Try
    End Function

    ''' <summary>
    ''' Used by an admin to unlock a schedule regardless who owns it
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objScheduleDAL">The schedule to unlock</param>
    Public Shared Sub UnCheckoutSchedule(ByVal strConnectionUrl As String, _
                                         ByVal objScheduleDAL As LorviVan.Domain.Schedule)

        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                Dim existingScheduleDAL As LorviVan.Domain.Schedule = _
                       context.Schedules.Where("it.ScheduleID = @id", _
                                                       New ObjectParameter("id", objScheduleDAL.ScheduleID)).FirstOrDefault()

                ' No user or machine is checked here, so the lock is cleared whoever holds it. A
                ' schedule that no longer exists is skipped, and SaveChanges then has nothing to
                ' write.
                If Not (existingScheduleDAL Is Nothing) Then
                    existingScheduleDAL.CheckedOutDate = Nothing
                    existingScheduleDAL.CheckedOutUserID = Nothing
                    existingScheduleDAL.CheckedOutMachine = Nothing
                End If

                context.SaveChanges(strConnectionUrl, True)

            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error admin unchecking out schedule", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This releases each listed schedule whoever holds it. IDs with no schedule are skipped, and
    ''' all changes are saved in one SaveChanges call. For example, three IDs of which one is
    ''' unknown clear two locks in a single write. An empty list writes nothing.
    ''' </summary>
    Public Shared Sub AdminUnCheckoutSchedule(ByVal strConnectionUrl As String, _
                                         ByVal lstGUIDs As List(Of Guid))
        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                For Each guidID As Guid In lstGUIDs

                    Dim objScheduleDAL As LorviVan.Domain.Schedule = _
                            context.Schedules.Where("it.ScheduleID = @id", _
                                                            New ObjectParameter("id", guidID)).FirstOrDefault()

                    If Not (objScheduleDAL Is Nothing) Then
                        objScheduleDAL.CheckedOutDate = Nothing
                        objScheduleDAL.CheckedOutUserID = Nothing
                        objScheduleDAL.CheckedOutMachine = Nothing
                    End If
                Next


                context.SaveChanges(strConnectionUrl, True)

            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error admin unchecking out schedule", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Used to get all the locked schedules
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    Public Shared Function GetAllLockedSchedules(ByVal strConnectionUrl As String) As List(Of LorviVan.Domain.Schedule)
        ' The empty list is only a starting value. The query result replaces it, and on failure
        ' the catch rethrows rather than returning it.
        Dim lstSchedules As New List(Of LorviVan.Domain.Schedule)
        Try

            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                lstSchedules = _
                    (From objScheduleDAL As LorviVan.Domain.Schedule In context.Schedules _
                      Where (String.IsNullOrEmpty(objScheduleDAL.CheckedOutUserID) = False)).ToList()


                Return lstSchedules

            End Using


        Catch ex As Exception

            WriteLogEntry(enumItemSeverity.Error, "Error GetAllLockedSchedules " & ex.Message)

            Dim specModelEx As New LorviVanException("Error GetAllLockedSchedules", ex)

            ' A lost connection is rethrown as LorviVanLostConnectionException, as reported by
            ' IsLostConnection, so callers can handle it apart from other failures. Every other
            ' error keeps the LorviVanException wrapper.
            If specModelEx.IsLostConnection = False Then
                Throw specModelEx
            Else
                Throw New LorviVanLostConnectionException("Lost Connection", ex)
            End If
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Gets all the schedules 
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <returns>A list of schedules</returns>
    Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of LorviVan.Domain.Schedule)
        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' This loads every schedule, locked or not, in one query. An empty table gives an
                ' empty list.
                Return context.Schedules.ToList()
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting Schedule by id", ex)
        End Try
    End Function

End Class
End Namespace
