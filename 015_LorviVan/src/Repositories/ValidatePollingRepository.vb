Imports LorviVan.Domain
Imports System.Data.EntityClient
Imports System.Data.Objects
Imports QUAVOVEXLogging


Namespace Repositories

    ''' <summary>
    ''' Shared-only data access for validate polling rows. Every method opens its own context from
    ''' the connection string and disposes it before returning.
    ''' </summary>
    Public MustInherit Class ValidatePollingRepository

        '-- Centralize server id for QUAVOVEX.
        Public Const QUAVOVEX_SERVER_ID As String = "QUAVOVEX"

        ''' <summary>
        ''' Replaces every unfinished poll, whatever its server, with the given one. The deletions
        ''' and the insert are staged on the context and written together by the single SaveChanges
        ''' call.
        ''' </summary>
        Public Shared Sub AddValidatePolling(ByVal strConnectionUrl As String, ByVal objValidatePolling As ValidatePolling)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    '-- Delete all unfinished validate polling objects.
                    Dim lstVP = From p In objContext.ValidatePollings Where p.Complete = False
                    For Each vp As ValidatePolling In lstVP
                        objContext.DeleteObject(vp)
                    Next

                    '-- Add the new one.
                    objContext.AddToValidatePollings(objValidatePolling)

                    '-- Save changes.
                    ' Only this call touches the store, so the write lock from the line above is
                    ' held just for the write.
                    objContext.SaveChanges(strConnectionUrl, True)

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                ' Callers always receive LorviVanException with the original error as
                ' InnerException. Every method here follows the same pattern after logging.
                Throw New LorviVanException("Error adding ValidatePolling", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Unlike AddValidatePolling, only unfinished polls for the two given server IDs are
        ''' removed, and rows for other servers stay. Both new rows go in with the deletions in the
        ''' same SaveChanges.
        ''' </summary>
        Public Shared Sub AddValidatePollingForQUAVOVEXAndCloudServer(ByVal strConnectionUrl As String, ByVal objQUAVOVEXValidatePollingDAL As ValidatePolling, ByVal objCloudValidatePollingDAL As ValidatePolling)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    '-- Delete all unfinished validate polling objects.
                    Dim lstVP = From p In objContext.ValidatePollings Where p.Complete = False And (p.ServerID = objQUAVOVEXValidatePollingDAL.ServerID Or p.ServerID = objCloudValidatePollingDAL.ServerID)
                    For Each vp As ValidatePolling In lstVP
                        objContext.DeleteObject(vp)
                    Next

                    '-- Add the new one for QUAVOVEX and the cloud.
                    objContext.AddToValidatePollings(objQUAVOVEXValidatePollingDAL)
                    objContext.AddToValidatePollings(objCloudValidatePollingDAL)

                    '-- Save changes.
                    objContext.SaveChanges(strConnectionUrl, True)

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding ValidatePolling", ex)
            End Try
        End Sub

        ''' <summary>
        ''' First throws when no row has the ID, so an unknown ID surfaces as LorviVanException.
        ''' </summary>
        Public Shared Sub RemoveValidatePolling(ByVal strConnectionUrl As String, ByVal objValidatePollingID As Guid)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    '-- Retreieve objValidatePolling.
                    Dim objValidatePolling As ValidatePolling = (From objVp In objContext.ValidatePollings.Where("it.ValidatePollingID = @id", New ObjectParameter("id", objValidatePollingID))).First()
                    objContext.DeleteObject(objValidatePolling)

                    '-- Save changes.
                    objContext.SaveChanges(strConnectionUrl, True)

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing ValidatePolling", ex)
            End Try
        End Sub

        ''' <summary>
        ''' The stored row is loaded first so the context tracks an entity with this key.
        ''' ApplyCurrentValues copies the given values onto that tracked row and fails without one.
        ''' An unknown ID already fails at First.
        ''' </summary>
        Public Shared Sub UpdateValidatePolling(ByVal strConnectionUrl As String, ByVal objValidatePolling As ValidatePolling)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    '-- Verify object valid.
                    Dim objExisting As ValidatePolling = (From objVp In objContext.ValidatePollings.Where("it.ValidatePollingID = @id", New ObjectParameter("id", objValidatePolling.ValidatePollingID))).First()

                    '-- Update.
                    objContext.ApplyCurrentValues("ValidatePollings", objValidatePolling)

                    '-- Save changes.
                    objContext.SaveChanges(strConnectionUrl, True)

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating ValidatePolling", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Verifies the object in the dictionary and sets each entry Complete = True
        ''' </summary>
        ''' <param name="dicCurrentPolls"></param>
        ''' <remarks></remarks>
        Public Shared Sub SetValidatePollingFlagComplete(ByVal strConnectionUrl As String, ByVal dicCurrentPolls As Dictionary(Of Guid, String), ByVal dteLastSuccessfulQUAVOVEXPollDate As Date, ByVal dteLastSuccessfulOfficeMasterPollDate As Date)
            ' Keys of dicCurrentPolls are the poll IDs to complete, and values are their server
            ' IDs. Every key must exist, or First throws and nothing is saved.
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    '-- Delete all other completed records.
                    Dim lstPrevious = From p In objContext.ValidatePollings Where p.Complete = True
                    For Each p As ValidatePolling In lstPrevious
                        ' Drops older completed rows only for servers present in this run, so each
                        ' such server keeps one completed row. The polls being completed are still
                        ' incomplete in the store, so this query does not return them.
                        If dicCurrentPolls.ContainsValue(p.ServerID) Then
                            objContext.DeleteObject(p)
                        End If
                    Next

                    '-- Save completed records for QUAVOVEX+ server and/or cloud server.
                    For Each objValidatePollingID As Guid In dicCurrentPolls.Keys
                        Dim objVP As ValidatePolling = (From p In objContext.ValidatePollings.Where("it.ValidatePollingID = @id", New ObjectParameter("id", objValidatePollingID))).First()

                        '-- Update Complete = True.
                        objVP.Complete = True

                        '-- Set date: QUAVOVEXPlus or OfficeMaster.
                        If objVP.ServerID = ValidatePollingRepository.QUAVOVEX_SERVER_ID Then
                            ' Any server ID other than QUAVOVEX_SERVER_ID gets the OfficeMaster
                            ' date.
                            objVP.StartDate = dteLastSuccessfulQUAVOVEXPollDate
                        Else
                            objVP.StartDate = dteLastSuccessfulOfficeMasterPollDate
                        End If

                        objContext.ApplyCurrentValues("ValidatePollings", objVP)
                    Next

                    '-- Save changes.
                    ' With an empty dictionary nothing is staged, yet the lock is still taken and
                    ' SaveChanges still runs.
                    objContext.SaveChanges(strConnectionUrl, True)

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating ValidatePolling", ex)
            End Try
        End Sub

        ''' <summary>
        ''' First throws for an unknown ID instead of returning Nothing.
        ''' </summary>
        Public Shared Function GetValidatePollingByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As ValidatePolling
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return (From objVp In objContext.ValidatePollings.Where("it.ValidatePollingID = @id", New ObjectParameter("id", objID))).First()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting ValidatePolling by id", ex)
            End Try
        End Function

        ''' <summary>
        ''' This is the current QUAVOVEX+ poll.
        ''' </summary>
        ''' <param name="strConnectionUrl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCurrentValidatePolling(ByVal strConnectionUrl As String) As ValidatePolling
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return GetCurrentValidatePolling(objContext)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting ValidatePolling by id", ex)
            End Try
        End Function

        ''' <summary>
        ''' This is the current QUAVOVEX+ poll.
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function GetCurrentValidatePolling(ByVal objContext As emSpecification) As ValidatePolling
            ' Reuses the caller's context, so callers that already hold one do not open a second.
            Try
                ' Newest QUAVOVEX_SERVER_ID row by StartDate, or Nothing when there is none.
                Return (From objVp In objContext.ValidatePollings.Where("it.ServerID = @serverId", New ObjectParameter("serverId", QUAVOVEX_SERVER_ID)).OrderBy("it.StartDate DESC")).FirstOrDefault
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting ValidatePolling by id", ex)
            End Try
        End Function

        ''' <summary>
        ''' This is the current Office Master poll.
        ''' </summary>
        ''' <param name="strConnectionUrl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetIncompleteValidatePollingIDOrEmpty(ByVal strConnectionUrl As String) As Guid
            ' Looks only at the newest QUAVOVEX_SERVER_ID poll, through GetCurrentValidatePolling.
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return GetIncompleteValidatePollingIDOrEmpty(objContext)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting iGetIncompleteValidatePollingIDOrEmpty", ex)
            End Try
        End Function

        ''' <summary>
        ''' This is the current Office Master poll.
        ''' </summary>
        ''' <param name="objContext"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetIncompleteValidatePollingIDOrEmpty(ByVal objContext As emSpecification) As Guid
            Try
                ' Guid.Empty covers both cases: no QUAVOVEX poll exists, or the newest one is
                ' complete. The two cases are not told apart.
                Dim uRet As Guid = Guid.Empty
                Dim objVP As ValidatePolling = GetCurrentValidatePolling(objContext)
                If objVP IsNot Nothing Then
                    If objVP.Complete = False Then uRet = objVP.ValidatePollingID
                End If
                Return uRet
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting GetIncompleteValidatePollingIDOrEmpty", ex)
            End Try
        End Function

        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of ValidatePolling)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' NoTracking returns detached entities that are not change-tracked by the
                    ' context disposed on return.
                    Return (From p In objContext.ValidatePollings.Execute(MergeOption.NoTracking)).ToList
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting ValidatePolling by nbsplus id", ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns True if an update is currently in progress false if not.
        ''' </summary>
        ''' <param name="strConnectionUrl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsValidateUpdateInProgress(ByVal strConnectionUrl As String) As Boolean
            Dim bRet As Boolean = False
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    '-- Retreieve objValidatePolling.
                    Dim objValidatePolling As ValidatePolling = (From objVp In objContext.ValidatePollings.Where("it.ServerID = @serverId", New ObjectParameter("serverId", QUAVOVEX_SERVER_ID)).OrderBy("it.StartDate DESC")).FirstOrDefault
                    ' False when no QUAVOVEX poll exists. Otherwise true only while the newest one
                    ' by StartDate is incomplete, as in GetCurrentValidatePolling.
                    If objValidatePolling IsNot Nothing Then bRet = (Not objValidatePolling.Complete)

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating ValidatePolling", ex)
            End Try
            Return bRet
        End Function

        ''' <summary>
        ''' Returns the last known successful QUAVOVEX+ date.
        ''' </summary>
        ''' <param name="strServerID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLastSuccessfulPollDate(ByVal strConnectionUrl As String, ByVal strServerID As String) As Date
            ' Date.MinValue is returned when the server has no completed row or its StartDate is
            ' null.
            Dim dteRet As Date = Date.MinValue
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    '-- Retreieve objValidatePolling.
                    Dim objValidatePolling As ValidatePolling = (From objVp In objContext.ValidatePollings.Where("it.Complete = True And it.ServerID = @serverId", New ObjectParameter("serverId", strServerID))).FirstOrDefault
                    ' No ordering is applied, so the first completed row found is taken.
                    ' SetValidatePollingFlagComplete deletes earlier completed rows for each
                    ' server it completes.
                    If objValidatePolling IsNot Nothing Then dteRet = objValidatePolling.StartDate.GetValueOrDefault

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error GetLastSuccessfulPollDate", ex)
            End Try
            Return dteRet
        End Function


    End Class
End Namespace
