' Stores, reads and counts Document rows through an emSpecification object context that
' ConnectionFactory builds from the supplied connection URL, and manages checkout locks on those
' documents. The first region covers add, remove, update, lookup by ID, a raw version query, a
' count, and a query that compares two stage status columns across Entities and Keywords. The
' checkout region keeps a per-document lock made of user ID, machine, time and lock count.
' CheckoutSpec takes the lock or raises its count, UnCheckoutSpec lowers the count and clears the
' lock at zero, and AdminUnCheckout clears it whoever holds it. The two Exclusively methods stamp
' or clear lock columns on several tables in one store command.
Imports LorviVan.Domain
Imports System.Data.Objects
Imports QUAVOVEXLogging.Logging

Namespace Repositories

    ''' <summary>
    ''' This class has only Shared members and is never instantiated. Each call opens and disposes
    ''' its own context for the given connection URL. Failures are logged and rethrown as
    ''' LorviVanException, except in GetDocumentCount.
    ''' </summary>
    Public MustInherit Class DocumentRepository

#Region "Methods"
        'Add Document
        Public Shared Sub AddDocument(ByVal strConnectionUrl As String, ByVal objDocument As Domain.Document)
            Try
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' AddToDocuments only queues the insert in this context; nothing reaches the
                    ' database until SaveChanges on the next line, and both must happen before the
                    ' Using block disposes the context.
                    objSpecEntities.AddToDocuments(objDocument)
                    objSpecEntities.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As System.Exception
                ' The original exception stays as the inner exception of the wrapper, so callers
                ' can still reach the underlying store error after it has been logged.
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding document", ex)
            End Try
        End Sub

        ''************************
        ' Purpose: Remove Document.
        ' Inputs: Data class of Document.
        ' Returns: N/A.
        Public Shared Sub RemoveDocument(ByVal strConnectionUrl As String, ByVal objDocument As Domain.Document)
            Try
                Dim objToRemove As Domain.Document
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Only the ID of the passed document is used; DeleteObject needs an entity
                    ' tracked by this context, so the stored row is loaded first. First throws
                    ' when no row has that ID, and the catch turns this into LorviVanException.
                    objToRemove = objSpecEntities.Documents.Where("it.ID = @id", New ObjectParameter("id", objDocument.ID)).First()
                    objSpecEntities.DeleteObject(objToRemove)
                    objSpecEntities.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As System.Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing document", ex)
            End Try
        End Sub

        '
        ' Update Document
        ' 
        Public Shared Sub UpdateDocument(ByVal strConnectionUrl As String, ByVal objDocument As Domain.Document)
            Try
                Dim objToUpdate As Domain.Document
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loading the stored row first matters: ApplyCurrentValues on the next line
                    ' works only on an entity already tracked under the same key, and First makes
                    ' an unknown ID fail instead of silently doing nothing.
                    objToUpdate = objSpecEntities.Documents.Where("it.ID = @id", New ObjectParameter("id", objDocument.ID)).First()
                    ' Scalar values of objDocument are copied onto the tracked entity in the
                    ' Documents set, so SaveChanges writes only the properties whose values
                    ' actually differ.
                    objSpecEntities.ApplyCurrentValues("Documents", objDocument)
                    objSpecEntities.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As System.Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating document", ex)
            End Try
        End Sub

        '
        ' Get Document By ID
        ' 
        Public Shared Function GetDocumentByID(ByVal strConnectionUrl As String, ByVal intID As Integer) As Domain.Document
            Try
                Dim objToGet As Domain.Document
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The entity is materialized here, inside the Using block, and handed back
                    ' after the context is disposed; an unknown ID makes First throw, which
                    ' becomes LorviVanException.
                    objToGet = objSpecEntities.Documents.Where("it.ID = @id", New ObjectParameter("id", intID)).First()
                End Using
                Return objToGet
            Catch ex As System.Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting document by id", ex)
            End Try
        End Function


        '
        ' Get Document Version By ID
        ' 
        Public Shared Function GetDocumentVersionByID(ByVal strConnectionUrl As String, ByVal intID As Integer) As String
            Try
                Dim returnedVersion As IEnumerable(Of String)
                ' The String.Empty start value is always overwritten on the line that reads the
                ' result, so a missing row yields Nothing, not an empty string.
                Dim returnedVersionString As String = String.Empty
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The SQL goes straight to the store table Document rather than through the
                    ' entity model, with intID passed as a parameter value instead of being joined
                    ' into the text.
                    returnedVersion = objSpecEntities.ExecuteStoreQuery(Of String)("SELECT DatabaseVersion FROM Document WHERE ID = ?", intID)
                    ' The result is read while the context is still open; ElementAtOrDefault(0)
                    ' returns Nothing when no row matches, so an unknown ID does not throw.
                    returnedVersionString = returnedVersion.ElementAtOrDefault(0)
                End Using
                Return returnedVersionString
            Catch ex As System.Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting document by id", ex)
            End Try
        End Function

        ' Get Document Count
        Public Shared Function GetDocumentCount(ByVal strConnectionUrl As String) As Integer
            Try
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Count runs as a query in the store, so no Document rows are loaded into
                    ' memory.
                    Return objSpecEntities.Documents.Count()
                End Using
            Catch ex As System.Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                ' A failure returns 0, the same value as an empty table, so callers cannot tell
                ' the two cases apart from the result alone.
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Each stage number from 1 to 5 maps to a fixed StatusNN column, and only these five names
        ''' are ever formatted into the Entity SQL text. Any other value throws ArgumentException,
        ''' which the catch below wraps as LorviVanException.
        ''' </summary>
        Public Shared Function GetSummaryOfStageChanges(ByVal strConnectionUrl As String, ByVal intPreviousStage As Integer, ByVal intCurrentStage As Integer) As System.Collections.Hashtable
            ' The Hashtable holds two keys, "Entities" and "Keywords", each mapped to a List of
            ' the matching domain type.
            Dim dataReturned As Hashtable
            dataReturned = New Hashtable()
            Dim entitiesToReturn As List(Of Domain.Entity)
            entitiesToReturn = New List(Of Domain.Entity)

            Dim keywordsToReturn As List(Of Domain.Keyword)
            keywordsToReturn = New List(Of Domain.Keyword)

            Try
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    Dim strWhereClause As String = ""

                    Dim strPrevStage As String
                    Select Case intPreviousStage
                        Case 1
                            strPrevStage = "Status01"
                        Case 2
                            strPrevStage = "Status02"
                        Case 3
                            strPrevStage = "Status03"
                        Case 4
                            strPrevStage = "Status04"
                        Case 5
                            strPrevStage = "Status05"
                        Case Else
                            Throw New ArgumentException("Invalid stage", "intPreviousStage")
                    End Select

                    Dim strCurrentStage As String
                    Select Case intCurrentStage
                        Case 1
                            strCurrentStage = "Status01"
                        Case 2
                            strCurrentStage = "Status02"
                        Case 3
                            strCurrentStage = "Status03"
                        Case 4
                            strCurrentStage = "Status04"
                        Case 5
                            strCurrentStage = "Status05"
                        Case Else
                            Throw New ArgumentException("Invalid stage", "intCurrentStage")
                    End Select

                    ' For example, stages 2 and 4 give "it.Status02 != it.Status04", which selects
                    ' rows whose status differs between those stages; passing the same stage twice
                    ' gives a clause that matches no row.
                    strWhereClause = String.Format("it.{0} != it.{1}", strPrevStage, strCurrentStage)

                    ' Both entity sets are filtered with the same clause, so Entity and Keyword
                    ' must both expose Status01 to Status05. NoTracking leaves the results
                    ' detached, and ToList reads them before the context is disposed.
                    entitiesToReturn = objSpecEntities.Entities.Where(strWhereClause).Execute(MergeOption.NoTracking).ToList
                    keywordsToReturn = objSpecEntities.Keywords.Where(strWhereClause).Execute(MergeOption.NoTracking).ToList


                End Using
            Catch ex As System.Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting document by id", ex)
            End Try
            ' These lines run only after the Try succeeds, because the catch always rethrows; the
            ' lists start empty, so a query that matches nothing still gives both keys.
            dataReturned.Add("Entities", entitiesToReturn)
            dataReturned.Add("Keywords", keywordsToReturn)
            Return dataReturned
        End Function

#End Region

#Region "CHECKOUT"


        ''<summary>Checkout specifically identified item</summary>
        Public Shared Function CheckoutSpec(ByVal strConnectionUrl As String, ByVal objSpecDAL As Domain.Document, ByVal strLoggedInUserID As String, ByVal strCurrentMachineName As String) As Domain.Document
            Try
                ' A missing user ID is rejected before any database work and, like any failure
                ' here, is wrapped in LorviVanException.
                If (String.IsNullOrEmpty(strLoggedInUserID)) Then
                    Throw New Exception("User ID is null")
                End If

                Dim checkoutTime As DateTime = DateTime.Now

                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' FirstOrDefault lets an unknown ID pass through: objSpecDAL comes back
                    ' unchanged and SaveChanges runs with nothing to write.
                    Dim objResult As Domain.Document = objSpecEntities.Documents.Where("it.ID = @id", New ObjectParameter("id", objSpecDAL.ID)).FirstOrDefault
                    If Not objResult Is Nothing Then
                        ' Three cases: an unlocked document is taken with count 1; the same user
                        ' on the same machine re-enters, so a count of 1 becomes 2 and the time is
                        ' refreshed; a lock held by anyone else is left untouched.
                        If String.IsNullOrEmpty(objResult.CheckedOutUserID) Then
                            objResult.CheckedOutUserID = strLoggedInUserID
                            objResult.CheckedOutTime = checkoutTime
                            objResult.CheckedOutMachine = strCurrentMachineName
                            objResult.CheckedOutLockCount = 1
                        ElseIf objResult.CheckedOutUserID = strLoggedInUserID And _
                               objResult.CheckedOutMachine = strCurrentMachineName Then
                            objResult.CheckedOutTime = checkoutTime
                            objResult.CheckedOutLockCount += 1
                        End If
                        'Apply outcome...
                        objSpecDAL.CheckedOutUserID = objResult.CheckedOutUserID
                        ' The caller's object receives the stored lock state whether or not the
                        ' lock was granted, so comparing its CheckedOutUserID with the requesting
                        ' user shows whether this call owns the lock.
                        objSpecDAL.CheckedOutTime = objResult.CheckedOutTime
                        objSpecDAL.CheckedOutMachine = objResult.CheckedOutMachine
                        objSpecDAL.CheckedOutLockCount = objResult.CheckedOutLockCount
                    End If
                    ' SaveChanges is the only step that persists the lock; the fields set above
                    ' are merely tracked changes until this runs.
                    objSpecEntities.SaveChanges(strConnectionUrl, True)
                    Return objSpecDAL
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Dim ex2 As New LorviVanException("Error checking out spec", ex)
                ' The wrapper's IsLostConnection decides which exception leaves the method: a lost
                ' connection is raised as LorviVanLostConnectionException around the original
                ' exception, so callers can handle it apart from other failures.
                If ex2.IsLostConnection = False Then
                    Throw ex2
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''<summary>UncheckoutSpec specifically identified item</summary>
        Public Shared Function UnCheckoutSpec(ByVal strConnectionUrl As String, ByVal objSpecDAL As Domain.Document, ByVal strLoggedInUserID As String, ByVal strCurrentMachineName As String) As Domain.Document
            Try
                If (String.IsNullOrEmpty(strLoggedInUserID)) Then
                    Throw New Exception("User ID is null")
                End If

                Dim checkoutTime As DateTime = DateTime.Now

                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objResult As Domain.Document = objSpecEntities.Documents.Where("it.ID = @id", New ObjectParameter("id", objSpecDAL.ID)).FirstOrDefault
                    If Not objResult Is Nothing Then
                        'first check if already exists...
                        If objResult.CheckedOutUserID = strLoggedInUserID And _
                           objResult.CheckedOutMachine = strCurrentMachineName Then
                            ' Only the holder, meaning the same user and machine, can release. A
                            ' Nothing count counts as 0, and a count already at 0 is not lowered
                            ' further.
                            Dim checkedOutLockCount As Integer = objResult.CheckedOutLockCount.GetValueOrDefault()
                            If checkedOutLockCount > 0 Then
                                checkedOutLockCount -= 1
                            Else
                                'Must have been reset by admin uncheckout anyway so nothing to do here
                            End If
                            ' The count is written back even when it was already 0, which also
                            ' turns a stored Nothing into 0.
                            objResult.CheckedOutLockCount = checkedOutLockCount
                            ' Reaching zero clears time, user and machine; for example, count 2
                            ' becomes 1 and keeps the lock, while count 1 becomes 0 and frees the
                            ' document.
                            If checkedOutLockCount = 0 Then
                                objResult.CheckedOutTime = Nothing
                                objResult.CheckedOutUserID = Nothing
                                objResult.CheckedOutMachine = Nothing
                            End If
                        End If
                        'Apply outcome...
                        objSpecDAL.CheckedOutUserID = objResult.CheckedOutUserID
                        objSpecDAL.CheckedOutTime = objResult.CheckedOutTime
                        objSpecDAL.CheckedOutMachine = objResult.CheckedOutMachine
                        objSpecDAL.CheckedOutLockCount = objResult.CheckedOutLockCount
                    End If
                    objSpecEntities.SaveChanges(strConnectionUrl, True)
                    Return objSpecDAL
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Dim ex2 As New LorviVanException("Error unchecking out entity", ex)
                If ex2.IsLostConnection = False Then
                    Throw ex2
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Clears the lock whoever holds it and sets the count to 0, with no user or machine check;
        ''' like the other checkout methods, it copies the stored state back onto objSpecDAL.
        ''' </summary>
        Public Shared Function AdminUnCheckout(ByVal strConnectionUrl As String, ByVal objSpecDAL As Domain.Document) As Domain.Document
            Try
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objResult As Domain.Document = objSpecEntities.Documents.Where("it.ID = @id", New ObjectParameter("id", objSpecDAL.ID)).FirstOrDefault
                    If Not objResult Is Nothing Then
                        objResult.CheckedOutTime = Nothing
                        objResult.CheckedOutUserID = Nothing
                        objResult.CheckedOutMachine = Nothing
                        objResult.CheckedOutLockCount = 0
                        'Apply outcome...
                        objSpecDAL.CheckedOutUserID = objResult.CheckedOutUserID
                        objSpecDAL.CheckedOutTime = objResult.CheckedOutTime
                        objSpecDAL.CheckedOutMachine = objResult.CheckedOutMachine
                        objSpecDAL.CheckedOutLockCount = objResult.CheckedOutLockCount
                    End If
                    objSpecEntities.SaveChanges(strConnectionUrl, True)
                End Using
                ' This is reached after the context is disposed; for an unknown ID, objSpecDAL is
                ' returned exactly as passed in.
                Return objSpecDAL
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.eError, "Error receiving notification " & ex.Message)
                Dim ex2 As New LorviVanException("Error admin unchecking out spec", ex)
                If ex2.IsLostConnection = False Then
                    Throw ex2
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Function


        ''<summary>Checkout complete specification only for specific user</summary>
        ''<summary>Uses direct SQLite commands so team binding capabilities are bypassed</summary>
        Public Shared Sub CheckoutAllExclusively(ByVal strConnectionUrl As String, ByVal strLoggedInUserID As String, ByVal strCurrentMachineName As String)
            ' Unlike CheckoutSpec, this applies no check on existing holders: every targeted row
            ' is overwritten with this user's lock.
            Try
                If (String.IsNullOrEmpty(strLoggedInUserID)) Then
                    Throw New Exception("User ID is null")
                End If
                Dim checkoutTime As DateTime = DateTime.Now

                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    Dim strSQL As String

                    ' The four UPDATE statements are joined with semicolons into one text and run
                    ' by a single ExecuteStoreCommand; the named parameters are shared by every
                    ' statement that refers to them.
                    strSQL = "UPDATE Entity SET CheckedOutUserId = @CheckedOutUserId, "
                    strSQL += "CheckedOutTime = @CheckedOutTime, "
                    strSQL += "CheckedOutMachine = @CheckedOutMachine, "
                    ' The lock count is set to 1 outright, so a re-entrant count built up earlier
                    ' through CheckoutSpec-style locking is not kept.
                    strSQL += "CheckedOutLockCount = '1'; "

                    strSQL += "UPDATE Keyword SET CheckedOutUserId = @CheckedOutUserId, "
                    strSQL += "CheckedOutTime = @CheckedOutTime, "
                    strSQL += "CheckedOutMachine = @CheckedOutMachine, "
                    strSQL += "CheckedOutLockCount = '1' "
                    ' Only Keyword rows whose KeywordType equals @UniversalKeywordType are locked;
                    ' the other statements have no filter and touch every row of their table.
                    strSQL += "WHERE KeywordType = @UniversalKeywordType; "

                    strSQL += "UPDATE Schedule SET CheckedOutUserId = @CheckedOutUserId, "
                    ' Schedule and ClassificationItem store the time in CheckedOutDate and have no
                    ' lock count column written here.
                    strSQL += "CheckedOutDate = @CheckedOutTime, "
                    strSQL += "CheckedOutMachine = @CheckedOutMachine; "

                    strSQL += "UPDATE ClassificationItem SET CheckedOutUserId = @CheckedOutUserId, "
                    strSQL += "CheckedOutDate = @CheckedOutTime, "
                    strSQL += "CheckedOutMachine = @CheckedOutMachine "

                    ' @UniversalKeywordType is bound to 1 here, and checkoutTime, taken once
                    ' before the command, gives all four tables the same timestamp.
                    objSpecEntities.ExecuteStoreCommand(strSQL, New System.Data.SQLite.SQLiteParameter("@CheckedOutUserId", strLoggedInUserID), New System.Data.SQLite.SQLiteParameter("@CheckedOutTime", checkoutTime), New System.Data.SQLite.SQLiteParameter("@CheckedOutMachine", strCurrentMachineName), New System.Data.SQLite.SQLiteParameter("@UniversalKeywordType", 1))
                End Using

            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.eError, "Error checking out exclusively " & ex.Message)
                Dim ex2 As New LorviVanException("Error checking out exclusively", ex)
                If ex2.IsLostConnection = False Then
                    Throw ex2
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub

        ''<summary>Uncheckout complete specification only for team users</summary>
        ''<summary>Uses direct SQLite commands so team binding capabilities are bypassed</summary>
        Public Shared Sub UncheckoutAllExclusively(ByVal strConnectionUrl As String)
            Try
                Using objSpecEntities As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    Dim strSQL As String

                    ' This mirrors CheckoutAllExclusively with the same tables and the same
                    ' Keyword filter, clearing values to NULL and the counts to 0 for every
                    ' holder, so no user ID is needed.
                    strSQL = "UPDATE Entity SET CheckedOutUserId = NULL, "
                    strSQL += "CheckedOutTime = NULL, "
                    strSQL += "CheckedOutMachine = NULL, "
                    strSQL += "CheckedOutLockCount = '0'; "

                    strSQL += "UPDATE Keyword SET CheckedOutUserId = NULL, "
                    strSQL += "CheckedOutTime = NULL, "
                    strSQL += "CheckedOutMachine = NULL, "
                    strSQL += "CheckedOutLockCount = '0' "
                    strSQL += "WHERE KeywordType = @UniversalKeywordType; "

                    strSQL += "UPDATE Schedule SET CheckedOutUserId = NULL, "
                    strSQL += "CheckedOutDate = NULL, "
                    strSQL += "CheckedOutMachine = NULL; "

                    strSQL += "UPDATE ClassificationItem SET CheckedOutUserId = NULL, "
                    strSQL += "CheckedOutDate = NULL, "
                    strSQL += "CheckedOutMachine = NULL"

                    ' The Keyword filter is the only placeholder in this text, so it is the only
                    ' parameter passed.
                    objSpecEntities.ExecuteStoreCommand(strSQL, New System.Data.SQLite.SQLiteParameter("@UniversalKeywordType", 1))
                End Using

            Catch ex As Exception
                ' The same wrapping rule as the other checkout methods applies: lost connections
                ' become LorviVanLostConnectionException, and everything else becomes
                ' LorviVanException.
                WriteLogEntry(enumItemSeverity.eError, "Error unchecking out exclusively " & ex.Message)
                Dim ex2 As New LorviVanException("Error unchecking out exclusively", ex)
                If ex2.IsLostConnection = False Then
                    Throw ex2
                Else
                    Throw New LorviVanLostConnectionException("Lost Connection", ex)
                End If
            End Try
        End Sub


#End Region


    End Class

End Namespace
