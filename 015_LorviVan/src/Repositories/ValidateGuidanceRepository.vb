' Stores and reads ValidateGuidance records through short-lived Entity Framework contexts obtained
' from ConnectionFactory for a connection URL. The add path replaces any record with the same flag
' type and source item, and can refuse the add when an UPDATE_CI_ADDED record already exists for
' that item. Other methods remove or update by ID, list by item, find the latest modification date
' for an item and its child clauses, and purge rows tied to incomplete polling runs. Only the
' context-taking add overload lets a caller share a context and defer SaveChanges; every other
' method opens, uses and disposes its own.
Imports System.Data.Objects
Imports QUAVOVEXLogging
Imports LorviVan.Domain
Imports LorviVan.Repositories

Namespace Repositories

    ''' <summary>
    ''' Holds only Shared members and is never instantiated. Each public call opens its own context
    ''' from the connection URL, and every failure is logged and rethrown as an LorviVanException with
    ''' the original as inner exception.
    ''' </summary>
    Public MustInherit Class ValidateGuidanceRepository

#Region " Insert/Aad/Update/Delete "

        ''' <summary>
        ''' Opens a context and runs the context overload with commit set to True, so the add is
        ''' saved before the context is disposed. A failure inside that call is logged there and
        ''' again here, and arrives as a LorviVanException wrapped inside another LorviVanException.
        ''' </summary>
        Public Shared Sub AddValidateGuidance(ByVal strConnectionUrl As String, ByVal objValidateGuidance As ValidateGuidance)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    AddValidateGuidance(objContext, objValidateGuidance, True)
                End Using
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error adding ValidateGuidance", excData)
            End Try

        End Sub

        ''' <summary>
        ''' The caller owns objContext and its lifetime. With bCommitToDB False nothing reaches the
        ''' database until the caller calls SaveChanges, so several adds can be batched in one save.
        ''' </summary>
        Public Shared Sub AddValidateGuidance(ByVal objContext As emSpecification, ByVal objValidateGuidance As ValidateGuidance, ByVal bCommitToDB As Boolean, Optional bFromKW As Boolean = False)

            Try

                ' Gathers every tracked record with the same flag type and source item as the new
                ' one. Deleting them before the add keeps at most one record per flag type and
                ' source item once the context is saved.
                Dim lstVG As List(Of ValidateGuidance) = (From g In objContext.ValidateGuidances _
                        Where g.ValidateFlagType = objValidateGuidance.ValidateFlagType And g.SourceItemID = objValidateGuidance.SourceItemID).ToList

                For Each objVG As ValidateGuidance In lstVG

                    objContext.ValidateGuidances.DeleteObject(objVG)
                Next

                ' The existence check is skipped only when bFromKW is True and the new record's
                ' flag type is CheckKeyword. Every other combination runs it.
                If bFromKW = False OrElse objValidateGuidance.ValidateFlagType <> ValidateGuidance.enumValidateFlagType.CheckKeyword Then

                    ' Example: a record for item X already has ValidateFlagType equal to
                    ' UPDATE_CI_ADDED, so a new record for X is neither added nor saved, and the
                    ' method returns without error.
                    Dim bExists As Boolean = (From vg In objContext.ValidateGuidances _
                            Where vg.ValidateFlagType = ValidateActionRepository.ActionType.UPDATE_CI_ADDED And vg.SourceItemID = objValidateGuidance.SourceItemID).Any
                    ' Returning here also skips SaveChanges. The deletions queued above are
                    ' withdrawn, so a caller that saves the context later keeps those records.
                    If bExists = True Then
                        lstVG.ForEach(AddressOf objContext.Detach)
                        Return
                    End If
                End If

                ' Reached either when no such record exists or when the check was skipped. The
                ' deletions queued above are sent together with this insert.
                objContext.AddToValidateGuidances(objValidateGuidance)

                If bCommitToDB Then

                    objContext.SaveChanges()

                End If

            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error adding ValidateGuidance", excData)
            End Try

        End Sub

        ''' <summary>
        ''' Unlike the single-record overload, this one neither removes existing records for the
        ''' same flag type and source item nor runs the UPDATE_CI_ADDED check. Every item is added
        ''' as given and saved in one call. An empty list still reaches SaveChanges with nothing
        ''' added.
        ''' </summary>
        Public Shared Sub AddValidateGuidance(ByVal strConnectionUrl As String, ByVal lstValidateGuidance As List(Of ValidateGuidance))

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    For Each objValidateGuidance As ValidateGuidance In lstValidateGuidance
                        objContext.AddToValidateGuidances(objValidateGuidance)
                    Next

                    ' Uses the two-argument SaveChanges overload of emSpecification with the
                    ' connection URL, not the parameterless one used by the context overload.
                    objContext.SaveChanges(strConnectionUrl, True)

                End Using
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error adding ValidateGuidance", excData)
            End Try

        End Sub

        Public Shared Sub RemoveValidateGuidance(ByVal strConnectionUrl As String, ByVal objValidateGuidanceID As Guid)

            Try
                ' Opened outside a Using block, so the Finally below disposes it whether the
                ' lookup, delete or save fails. A failure in GetObjectContext itself goes straight
                ' to the outer Catch.
                Dim objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Try
                    ' First throws when no record has this ID. The delete then fails as a
                    ' LorviVanException rather than being ignored.
                    Dim objRetrievedValidateGuidance As ValidateGuidance = _
                      objContext.ValidateGuidances.Where("it.ValidateGuidanceID = @id", _
                                                 New ObjectParameter("id", objValidateGuidanceID)).First
                    objContext.DeleteObject(objRetrievedValidateGuidance)
                    objContext.SaveChanges(strConnectionUrl, True)
                Finally
                    objContext?.Dispose()
                End Try
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error removing ValidateGuidance", excData)
            End Try

        End Sub

        ''' <summary>
        ''' Copies the scalar values of a detached ValidateGuidance onto the stored row with the
        ''' same ValidateGuidanceID.
        ''' </summary>
        Public Shared Sub UpdateValidateGuidance(ByVal strConnectionUrl As String, ByVal objValidateGuidance As ValidateGuidance)

            Try
                Dim objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Try
                    ' The result is never read. The query loads and tracks the stored entity, and
                    ' ApplyCurrentValues needs that entity to already be in the context under the
                    ' same key.
                    Dim objRetrievedValidateGuidance As ValidateGuidance = _
                      objContext.ValidateGuidances.Where("it.ValidateGuidanceID = @id", _
                                                 New ObjectParameter("id", objValidateGuidance.ValidateGuidanceID)).First
                    ' Overwrites the tracked entity's current values with those of
                    ' objValidateGuidance and marks the changed properties modified, so
                    ' SaveChanges writes only what differs.
                    objContext.ApplyCurrentValues(Of ValidateGuidance) _
                      ("ValidateGuidances", objValidateGuidance)
                    objContext.SaveChanges(strConnectionUrl, True)
                Finally
                    objContext?.Dispose()
                End Try
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error updating ValidateGuidance", excData)
            End Try

        End Sub

#End Region

#Region " Selects "

        Public Shared Function GetValidateGuidanceByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As ValidateGuidance

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The entity is materialized before the Using block disposes the context, so
                    ' it is returned detached. A missing ID makes First throw, and the caller
                    ' receives that as a LorviVanException.
                    Return objContext.ValidateGuidances.Where("it.ValidateGuidanceID = @id", _
                                                 New ObjectParameter("id", objID)).First
                End Using
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error getting ValidateGuidance by id", excData)
            End Try

        End Function

        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of ValidateGuidance)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' NoTracking keeps the entities from being attached to the context, which is
                    ' disposed straight after the list is built.
                    Return objContext.ValidateGuidances.Execute(MergeOption.NoTracking).ToList
                End Using
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error getting all ValidateGuidance", excData)
            End Try

        End Function

        Public Shared Function GetByItemID(ByVal strConnectionUrl As String, ByVal objItemID As Guid) As List(Of ValidateGuidance)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList runs the query while the context is still open. An item with no
                    ' records gives an empty list, not an exception.
                    Return objContext.ValidateGuidances.Where("it.SourceItemID = @id", _
                                                 New ObjectParameter("id", objItemID)).ToList
                End Using
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error getting  ValidateGuidance by itemID", excData)
            End Try

        End Function

        ''' <summary>
        ''' Returns the LastModifiedDate of the item's most recently modified record, or
        ''' Date.MinValue when the item has none.
        ''' </summary>
        Public Shared Function GetLastValidateGuidanceDateBySourceID(ByVal strConnectionUrl As String, ByVal objSourceItemID As Guid) As Date

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objValidateGuidance As ValidateGuidance = objContext.ValidateGuidances.Where("it.SourceItemID = @id", _
                                                 New ObjectParameter("id", objSourceItemID)).OrderBy("it.LastModifiedDate DESC").FirstOrDefault

                    If objValidateGuidance IsNot Nothing Then

                        ' A record whose LastModifiedDate is Nothing yields the default Date
                        ' value.
                        Return objValidateGuidance.LastModifiedDate.GetValueOrDefault

                    Else

                        Return Date.MinValue
                    End If
                End Using

            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error getting GetOutstandingValidateActions", excData)
            End Try
        End Function

        ''' <summary>
        ''' Combines the parent item's latest record date with the latest flag-24 record date of
        ''' each child clause and returns the greater of them.
        ''' </summary>
        Public Shared Function GetLastValidateGuidanceDateForPrelimWorksection(ByVal strConnectionUrl As String, ByVal objSourceItemID As Guid, ByVal lstChildClauseSourceIDs As List(Of Guid)) As Date

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Stays at Date.MinValue when neither the parent nor any child has a matching
                    ' record, so callers get the same "none" value as
                    ' GetLastValidateGuidanceDateBySourceID.
                    Dim dteLastDate As Date = Date.MinValue
                    Dim objValidateGuidance As ValidateGuidance = objContext.ValidateGuidances.Where("it.SourceItemID = @id", _
                                                 New ObjectParameter("id", objSourceItemID)).OrderBy("it.LastModifiedDate DESC").FirstOrDefault
                    If objValidateGuidance IsNot Nothing Then
                        dteLastDate = objValidateGuidance.LastModifiedDate.GetValueOrDefault
                    End If

                    'Look for the clause added flag in all child clauses, except keywords
                    Const CLAUSE_ADDED_ALL_EXCEPT_KEYWORDS_FLAG As Integer = 24
                    ' Runs one query per child ID. An empty child list returns just the parent's
                    ' date.
                    For Each gdChildSourceID As Guid In lstChildClauseSourceIDs

                        objValidateGuidance = objContext.ValidateGuidances.Where("it.SourceItemID = @id And it.ValidateFlagType = @clauseAddedFlag", _
                                                   New ObjectParameter("id", gdChildSourceID), _
                                                   New ObjectParameter("clauseAddedFlag", CLAUSE_ADDED_ALL_EXCEPT_KEYWORDS_FLAG)).OrderBy("it.LastModifiedDate DESC").FirstOrDefault
                        If objValidateGuidance IsNot Nothing Then
                            ' Example: the parent's latest record is at 10:00, child A's latest
                            ' flag-24 record is at 11:00 and child B has none. The result is
                            ' 11:00. A child date equal to the current value leaves it unchanged.
                            If objValidateGuidance.LastModifiedDate.GetValueOrDefault > dteLastDate Then
                                dteLastDate = objValidateGuidance.LastModifiedDate.GetValueOrDefault
                            End If
                        End If
                    Next

                    Return dteLastDate

                End Using

            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error getting GetOutstandingValidateActions", excData)
            End Try
        End Function

        ''' <summary>
        ''' Removes every ValidateAction, ValidateGuidance, Keyword and ValidatePolling row that
        ''' belongs to a polling run whose Complete flag is false.
        ''' </summary>
        Public Shared Sub ClearAbortedValidateGuidance(ByVal strConnectionUrl As String)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    Dim objPolling As ValidatePolling = objContext.ValidatePollings.Where("it.Complete = @complete", _
                                                                                                                  New ObjectParameter("complete", False)).FirstOrDefault

                    ' When no incomplete polling exists, the four delete commands are skipped.
                    If objPolling Is Nothing Then Return

                    ' These commands run directly against the store, not through change tracking,
                    ' and they take effect at once without SaveChanges. Their order removes
                    ' actions before the guidance they reference by ID, and guidance and keywords
                    ' before their polling rows. As a result, no remaining row still refers to a
                    ' deleted one.
                    objContext.ExecuteStoreCommand("DELETE FROM ValidateAction Where ValidateGuidanceID IN (SELECT ValidateGuidanceID FROM ValidateGuidance WHERE ValidatePollingID IN (SELECT ValidatePollingID FROM ValidatePolling WHERE Complete = '0'))")
                    objContext.ExecuteStoreCommand("DELETE FROM ValidateGuidance Where ValidatePollingID IN (SELECT ValidatePollingID FROM ValidatePolling WHERE Complete = '0')")
                    objContext.ExecuteStoreCommand("DELETE FROM Keyword Where ValidatePollingID IN (SELECT ValidatePollingID FROM ValidatePolling WHERE Complete = '0')")
                    ' Runs last because the three commands above find their rows through these
                    ' polling rows. Deleting them earlier would leave those commands with nothing
                    ' to match.
                    objContext.ExecuteStoreCommand("DELETE FROM ValidatePolling WHERE Complete = '0'")
                End Using
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error ClearAbortedValidateGuidance " & excData.Message)
                Throw New LorviVanException("Error ClearAbortedValidateGuidance", excData)
            End Try
        End Sub


        ''' <summary>
        ''' Any sends an existence query and loads no entity. A missing ID returns False instead of
        ''' throwing the way GetValidateGuidanceByID does.
        ''' </summary>
        Public Shared Function ValidateGuidanceExists(ByVal strConnectionUrl As String, ByVal objValidateGuidanceID As Guid) As Boolean

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return objContext.ValidateGuidances.Where("it.ValidateGuidanceID = @id", _
                                                 New ObjectParameter("id", objValidateGuidanceID)).Any
                End Using
            Catch excData As Exception
                Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error_Operational, _
                  "Error receiving notification " & excData.Message)
                Throw New LorviVanException("Error getting ValidateGuidanceExists", excData)
            End Try

        End Function
#End Region

    End Class

End Namespace
