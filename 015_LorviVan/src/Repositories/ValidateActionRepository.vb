' Reads and changes ValidateAction rows through an emSpecification context obtained from
' ConnectionFactory, and answers whether outstanding actions block further work on items, systems,
' prelims or worksections. Methods that take a connection URL open a context for one call, dispose
' it before returning, log any failure and rethrow it wrapped in a LorviVanException. Methods that
' take an emSpecification work inside the caller's context and save only when a commit flag is
' set, so a caller can batch several calls into one SaveChanges. Many filters share one core test:
' ActionStatus is zero or Pending, IsParked is False, and the guidance's ValidatePollingID differs
' from the current incomplete polling ID, so actions from a poll still being written are ignored.
' Several methods parse the XML held in AdditionalInfo, and accept/reject passes each action's
' guidance date to KeywordRepository or EntityRepository according to its flag type.
Imports System.Data.Objects
Imports LorviVan.Domain
Imports QUAVOVEXLogging

Namespace Repositories

    ''' <summary>
    ''' Every member is Shared and the class is MustInherit, so callers use the members through the
    ''' class name and no instance is ever created here.
    ''' </summary>
    Public MustInherit Class ValidateActionRepository
        ''' <summary>
        ''' Values are compared directly with the integer stored in
        ''' ValidateGuidance.ValidateFlagType, so changing any number here changes which stored rows
        ''' match in the queries and in the Select Case of AcceptOrRejectValidateAction.
        ''' </summary>
        Friend Enum ActionType
            NONE = -1
            UPDATE_CLS_REMOVED = 4
            UPDATE_CLS_RENAMED = 5
            UPDATE_CLS_RENUMBERED = 6
            UPDATE_CI_REMOVED = 8
            UPDATE_CI_CHANGED = 9
            UPDATE_CI_ADDED = 10
            UPDATE_CI_RENAMED = 11
            UPDATE_CI_MOVED = 12
            UPDATE_DVAL_ADDED = 13
            UPDATE_DVAL_UPDATED = 14
            UPDATE_DVAL_REMOVED = 15
            UPDATE_SVAL_MODIFIED = 16
            UPDATE_GUID_CHANGE = 17
            ''' <summary>
            ''' Added-clause actions are the only flag type whose AdditionalInfo XML is read for
            ''' SourceID and Contracts data by the added-clause methods below.
            ''' </summary>
            UPDATE_CLS_NEW = 24
            UPDATE_CLS_RECLASSIFIED_OLD = 25
            UPDATE_CLS_RECLASSIFIED_NEW = 26
        End Enum

        ''' <summary>
        ''' Public because callers pass it to HasOutstandingValidateActions; the integer value is
        ''' compared with ValidateGuidance.SourceType, for example OfficeMaster is matched against a
        ''' stored 2.
        ''' </summary>
        Public Enum SourceType
            ''' <summary>
            ''' NotSet is never matched against stored data; in HasOutstandingValidateActions it
            ''' means the source filter is left out entirely.
            ''' </summary>
            NotSet = 0
            QUAVOVEX = 1
            OfficeMaster = 2
        End Enum

        ''' <summary>
        ''' Add a ValidateAction.
        ''' </summary>
        Public Shared Sub AddValidateAction(ByVal strConnectionUrl As String, ByVal objValidateAction As Domain.ValidateAction)
            Try
                ' A fresh context per call means the added entity is tracked only for this call
                ' and the connection is released by the Using block even when SaveChanges throws.
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objContext.AddToValidateActions(objValidateAction)
                    ' Nothing reaches the database until this call, so any failure before it
                    ' leaves the store unchanged.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                ' The log entry gets only the message, while the wrapped exception keeps the
                ' original as InnerException for callers that need the full detail.
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error adding ValidateAction", ex))
            End Try
        End Sub

        ''' <summary>
        ''' Remove a ValidateAction.
        ''' </summary>
        Public Shared Sub RemoveValidateAction(ByVal strConnectionUrl As String, ByVal objValidateActionID As Guid)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when no action has this ID, and the caller then gets an
                    ' LorviVanException.
                    Dim objValidateAction As ValidateAction = objContext.ValidateActions.Where("it.ValidateActionID = @id", New ObjectParameter("id", objValidateActionID)).First()
                    ' DeleteObject only marks the tracked entity as deleted; the row is removed by
                    ' the SaveChanges that follows in the same context.
                    objContext.DeleteObject(objValidateAction)
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error removing ValidateAction", ex))
            End Try

        End Sub

        ''' <summary>
        ''' Update a ValidateAction.
        ''' </summary>
        Public Shared Sub UpdateValidateAction(ByVal strConnectionUrl As String, ByVal objValidateAction As Domain.ValidateAction)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The lookup result is unused by name but needed: it brings the stored row
                    ' into this context, and ApplyCurrentValues then copies the scalar values of
                    ' objValidateAction onto that tracked row. Without it ApplyCurrentValues finds
                    ' no entity with that key and throws; First also throws when the ID is absent.
                    Dim objResultsValidateAction As ValidateAction = objContext.ValidateActions.Where("it.ValidateActionID = @id", New ObjectParameter("id", objValidateAction.ValidateActionID)).First()
                    ' Only scalar properties are copied, so relationship changes on the passed
                    ' object are not written by this update.
                    objContext.ApplyCurrentValues("ValidateActions", objValidateAction)
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error updating ValidateAction", ex))
            End Try
        End Sub

        ''' <summary>
        ''' Get a ValidateAction by id.
        ''' </summary>
        Public Shared Function GetValidateActionByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As ValidateAction
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when the ID is not found, so this never returns Nothing.
                    ' The returned entity comes from a disposed context, so related objects not
                    ' already loaded cannot be loaded from it afterwards.
                    Return objContext.ValidateActions.Where("it.ValidateActionID = @id", New ObjectParameter("id", objID)).First()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting ValidateAction by id", ex))
            End Try
        End Function


        ''' <summary>
        ''' Get a ValidateAction by ValidateGuidance ID.
        ''' </summary>
        Public Shared Function GetValidateActionsByValidateGuidanceID(ByVal strConnectionUrl As String, ByVal objValidateGuidanceID As Guid) As List(Of ValidateAction)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Returns an empty list when the guidance has no actions; the entities belong
                    ' to a context disposed on return, so related objects not already loaded
                    ' cannot be loaded later.
                    Return objContext.ValidateActions.Where("it.ValidateGuidanceID = @id", New ObjectParameter("id", objValidateGuidanceID)).ToList()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting ValidateActions by ValidateGuidance id", ex))
            End Try
        End Function

        ''' <summary>
        ''' Gets all ValidateActions
        ''' </summary>
        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of ValidateAction)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' NoTracking skips change tracking for every row read, and the whole table is
                    ' returned in one list.
                    Return objContext.ValidateActions.Execute(MergeOption.NoTracking).ToList()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception 
                Throw (New LorviVanException("Error getting ValidateAction by nbsplus id", ex))
            End Try
        End Function

        ''' <summary>
        ''' Gets whether there are any ValidateActions that have an outstanding action type
        ''' </summary>
        Public Overloads Shared Function HasOutstandingValidateActions( _
            ByVal strConnectionUrl As String, _
            ByVal objCurrentIncompleteGUID As Guid, _
            Optional ByVal enmSourceType As SourceType = SourceType.NotSet _
        ) As Boolean

            Dim bResult As Boolean = False

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The Return value is computed before the Using block disposes the context, so
                    ' the shared overload runs against a live context.
                    Return HasOutstandingValidateActions(objContext, objCurrentIncompleteGUID, enmSourceType)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting HasOutstandingValidateActions", ex))
            End Try
        End Function

        ''' <summary>
        ''' Gets whether there are any ValidateActions that have an outstanding action type
        ''' </summary>
        Public Overloads Shared Function HasOutstandingValidateActions( _
            ByVal objContext As emSpecification, _
            ByVal objCurrentIncompleteGUID As Guid, _
            Optional ByVal enmSourceType As SourceType = SourceType.NotSet _
        ) As Boolean

            Dim bResult As Boolean = False

            Try
                ' With NotSet the query matches actions from any source type; otherwise the extra
                ' SourceType test narrows it to one source.
                If enmSourceType = SourceType.NotSet Then
                    ' The filter runs in the database; Any then stops reading at the first
                    ' returned row, so the result only says whether at least one match exists.
                    bResult = objContext.ValidateActions _
                                        .Where("it.ActionStatus = 0 And it.IsParked = False And it.ValidateGuidance.ValidatePollingID <> @incompletepollid", New ObjectParameter("incompletepollid", objCurrentIncompleteGUID)) _
                                        .Execute(MergeOption.NoTracking).Any()
                Else
                    ' The enum is converted so the parameter is an integer, for example
                    ' SourceType.QUAVOVEX becomes 1 and is compared with
                    ' ValidateGuidance.SourceType.
                    Dim intSourceType As Integer = Convert.ToInt32(enmSourceType)
                    bResult = objContext.ValidateActions _
                                        .Where( _
                                            "it.ActionStatus = 0 And it.IsParked = False And it.ValidateGuidance.ValidatePollingID <> @incompletepollid And it.ValidateGuidance.SourceType = @sourcetype", _
                                            New ObjectParameter("incompletepollid", objCurrentIncompleteGUID), _
                                            New ObjectParameter("sourcetype", intSourceType) _
                                         ) _
                                        .Execute(MergeOption.NoTracking).Any()
                End If

                Return bResult
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting HasOutstandingValidateActions", ex))
            End Try
        End Function


        ''' <summary>
        ''' Checks for parked or non-parked items in a list of schedule item IDs
        ''' for other non-parked items.
        ''' </summary>
        Public Shared Function ScheduleEntitiesHaveOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid, ByVal lstEntityIDs As List(Of Guid)) As Boolean
            Dim bResult As Boolean = False
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' One query per ID, stopping at the first hit. An empty list returns False,
                    ' and a Nothing list fails with an LorviVanException.
                    For Each objEntityID As Guid In lstEntityIDs
                        ' The same @id parameter is used twice, so an action matches when it
                        ' belongs to the entity itself or when that entity is its parent.
                        bResult = objContext.ValidateActions _
                                            .Where( _
                                                "it.ActionStatus = 0 And it.IsParked = False And (it.ItemID = @id Or it.ParentEntityID = @id) And it.ValidateGuidance.ValidatePollingID <> @incompletepollid", _
                                                New ObjectParameter("incompletepollid", objCurrentIncompleteGUID), _
                                                New ObjectParameter("id", objEntityID) _
                                             ) _
                                            .Execute(MergeOption.NoTracking).Any()
                        If bResult Then
                            Exit For
                        End If
                    Next
                End Using
                Return bResult
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting SystemOrPrelimHasOutstandingValidateActions", ex))
            End Try
        End Function

        ''' <summary>
        ''' Gets whether the system contains any ValidateActions that have an outstanding action type
        ''' </summary>
        Public Shared Function SystemHasOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid, ByVal objSystemID As Guid) As Boolean
            Dim bResult As Boolean = False
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Only actions whose ParentSystemOrPrelimID equals the system ID count;
                    ' actions attached to the system through other fields are not considered.
                    bResult = objContext.ValidateActions _
                                        .Where( _
                                            "it.ActionStatus = 0 And it.IsParked = False " & _
                                            "And it.ParentSystemOrPrelimID = @id " & _
                                            "And it.ValidateGuidance.ValidatePollingID <> @incompletepollid", _
                                            New ObjectParameter("incompletepollid", objCurrentIncompleteGUID), New ObjectParameter("id", objSystemID) _
                                         ) _
                                        .Execute(MergeOption.NoTracking).Any()
                End Using
                Return bResult
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting SystemHasOutstandingValidateActions", ex))
            End Try
        End Function

        ''' <summary>
        ''' Gets whether the Worksection contains any ValidateActions that have an outstanding action type
        ''' </summary>
        Public Shared Function PrelimWorksectionHasOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid, ByVal objPrelimWorksectionID As Guid, Optional ByVal intCurrentContract As Integer = 0) As Boolean
            Dim bResult As Boolean = False
            Dim lstOustandingActions As List(Of ValidateAction)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' A contract of zero, the default, means a plain existence test with no look
                    ' at contract numbers.
                    If intCurrentContract = 0 Then
                        bResult = objContext.ValidateActions _
                                            .Where( _
                                                "it.ActionStatus = 0 And it.IsParked = False " & _
                                                "And it.ParentSystemOrPrelimID = @id " & _
                                                "And it.ValidateGuidance.ValidatePollingID <> @incompletepollid", _
                                                New ObjectParameter("incompletepollid", objCurrentIncompleteGUID), New ObjectParameter("id", objPrelimWorksectionID) _
                                             ) _
                                            .Execute(MergeOption.NoTracking).Any()
                        Return bResult
                    End If

                    ' Debug.Print is compiled only into debug builds, so this has no effect in
                    ' release output.
                    Debug.Print("Current Contract = " & intCurrentContract)
                    ' Same filter as the zero-contract branch, but the rows are materialised so
                    ' the helper can inspect each one; the helper is called while the context is
                    ' still open because it may load each action's ValidateGuidance reference.
                    lstOustandingActions = objContext.ValidateActions _
                                        .Where( _
                                            "it.ActionStatus = 0 And it.IsParked = False " & _
                                            "And it.ParentSystemOrPrelimID = @id " & _
                                            "And it.ValidateGuidance.ValidatePollingID <> @incompletepollid", _
                                            New ObjectParameter("incompletepollid", objCurrentIncompleteGUID), New ObjectParameter("id", objPrelimWorksectionID) _
                                         ) _
                                        .Execute(MergeOption.NoTracking).ToList()

                    'We need to check the contract no of pending added clauses 
                    ' - we will load the AdditionalInfo for the outstanding actions 
                    ' - if we find any pending added clauses that are not from the same contract as the current flag level then that will prevent the current contract.
                    bResult = WorksectionHasPendingAddedClausesInContract(lstOustandingActions, intCurrentContract)
                End Using
                Return bResult
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting PrelimWorksectionHasOutstandingValidateActions", ex))
            End Try
        End Function

        ''' <summary>
        ''' Checks if the prelim Worksection has any outstanding (non-parked) validate actions which represent Added clauses but containing "Contract" tags
        ''' </summary>
        Private Shared Function WorksectionHasPendingAddedClausesInContract(ByVal lstOustandingActions As List(Of ValidateAction), ByVal intCurrentContract As Integer) As Boolean
            ' Returns True as soon as one action blocks the contract: any action whose guidance is
            ' not UPDATE_CLS_NEW, or an UPDATE_CLS_NEW action whose AdditionalInfo lists the
            ' current contract. For example, with contract 3, an added clause listing contracts 1
            ' and 3 gives True, one listing only 1 is skipped, and an empty list gives False.
            Dim bResult As Boolean = False
            Try
                Dim xnsBase As XNamespace = XNamespace.Get("")
                Dim xnContracts As XName = xnsBase.GetName("Contracts")
                Dim xnContract As XName = xnsBase.GetName("Contract")

                For Each objAction As ValidateAction In lstOustandingActions
                    ' Loading the reference needs the context that read the action still open,
                    ' which holds because the only caller runs inside its Using block.
                    If Not objAction.ValidateGuidanceReference.IsLoaded Then
                        objAction.ValidateGuidanceReference.Load()
                    End If

                    ' A Nothing flag type does not equal UPDATE_CLS_NEW, so such an action also
                    ' takes the Else branch and blocks the contract.
                    If objAction.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_NEW Then
                        If Not String.IsNullOrEmpty(objAction.AdditionalInfo) Then
                            ' AdditionalInfo that is not well-formed XML throws here and ends the
                            ' whole check.
                            Dim xeAddInfo As XElement = XElement.Parse(objAction.AdditionalInfo)
                            'Do not allow flags if there are pending added clauses with contract tags.
                            If xeAddInfo.Elements(xnContracts).FirstOrDefault() IsNot Nothing Then
                                Dim intValue As Integer = 0
                                ' Only Contract elements directly under a Contracts element that
                                ' is itself a direct child of the root are read.
                                For Each xeContract As XElement In xeAddInfo.Elements(xnContracts).Elements(xnContract)
                                    Debug.Print("Contract No " & xeContract.Value)
                                    ' Values that are not integers are skipped rather than treated
                                    ' as a mismatch or an error.
                                    If Integer.TryParse(xeContract.Value, intValue) Then
                                        If intValue = intCurrentContract Then
                                            'Does not allow current contract flag if there are pending added clauses for the current contract. 
                                            bResult = True
                                            ' This Exit For leaves only the inner contract loop;
                                            ' the check below then leaves the outer loop too.
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            'Continue for the next outstanding action.
                            If bResult = False Then
                                Continue For
                            Else
                                ' Reached only when a matching contract set bResult, so the first
                                ' hit ends the scan.
                                Exit For
                            End If
                        Else
                            'Pending added clauses with no contract info do not prevent the flag.
                            Continue For
                        End If
                    Else
                        'Do not allow the flag if outstanding validate actions are not pending added clauses
                        bResult = True
                        Exit For
                    End If
                Next

                ' An empty action list never enters the loop and returns False.
                Return bResult
            Catch ex As Exception
                ' Any failure, including AdditionalInfo that is not well-formed XML, is passed on
                ' to the caller.
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Gets whether the system contains any ValidateActions that have an outstanding action type
        ''' </summary>
        Public Shared Function ItemHasOutstandingValidateActionsByNotation(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid, ByVal strNotation As String) As Boolean
            Dim bResult As Boolean = False
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' StartsWith makes this a prefix match, so a notation of "4.1" also matches
                    ' actions under "4.1.2" and "4.12".
                    bResult = objContext.ValidateActions.Where(Function(a) a.ParentSystemOrPrelimNotation.StartsWith(strNotation) And a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And a.IsParked = False And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID).Select(Function(a) a.ParentSystemOrPrelimNotation).Any()
                End Using
                Return bResult
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting SystemOrPrelimHasOutstandingValidateActions", ex))
            End Try
        End Function


        ''' <summary>
        ''' Answers whether one item still has outstanding actions, optionally counting actions
        ''' whose parent entity is the item, using the same pending, non-parked and polling filters
        ''' as the other checks.
        ''' </summary>
        Public Overloads Shared Function ItemHasOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid, ByVal objItemID As Guid, ByVal bIncludeChildItemsValidateActions As Boolean) As Boolean
            Dim bResult As Boolean = False
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim strWhereClause As String = ""
                    ' With children the item ID is tested against both ItemID and ParentEntityID;
                    ' without them only actions on the item itself count.
                    If bIncludeChildItemsValidateActions Then
                        strWhereClause = "it.ActionStatus = 0 And it.IsParked = False And (it.ItemID = @id Or it.ParentEntityID = @id) And it.ValidateGuidance.ValidatePollingID <> @incompletepollid"
                    Else
                        strWhereClause = "it.ActionStatus = 0 And it.IsParked = False And it.ItemID = @id And it.ValidateGuidance.ValidatePollingID <> @incompletepollid"
                    End If
                    bResult = objContext.ValidateActions _
                                        .Where( _
                                            strWhereClause, _
                                            New ObjectParameter("incompletepollid", objCurrentIncompleteGUID), _
                                            New ObjectParameter("id", objItemID) _
                                         ) _
                                        .Execute(MergeOption.NoTracking).Any()
                End Using
                Return bResult
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting ItemHasOutstandingValidateActions", ex))
            End Try
        End Function

        ''' <summary>
        ''' Gets list of SystemOrPrelim IDs which contain any outstanding ValidateActions
        ''' </summary>
        Public Overloads Shared Function GetSystemOrPrelimIDsWithOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid) As List(Of Guid)
            Dim lstSystemOrPrelimID As List(Of Nullable(Of Guid)) = New List(Of Nullable(Of Guid))

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Distinct runs in the database, so each parent ID, including a null one,
                    ' arrives once.
                    lstSystemOrPrelimID = objContext.ValidateActions.Where(Function(a) a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And a.IsParked = False And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID).Select(Function(a) a.ParentSystemOrPrelimID).Distinct().ToList()
                End Using
                ' GetValueOrDefault turns a null parent into Guid.Empty, which is then dropped, so
                ' only actions with a real parent contribute an ID.
                Return lstSystemOrPrelimID.Where(Function(s) s.GetValueOrDefault <> Guid.Empty).Select(Of Guid)(Function(s) s.GetValueOrDefault).ToList()
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting ItemsHaveOutstandingValidateActions", ex))
            End Try

        End Function


        ''' <summary>
        ''' Gets all ValidateActions that have an outstanding action type
        ''' </summary>
        Public Shared Overloads Function GetOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid) As List(Of ValidateAction)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' No source-type filter is applied, and the entities come from a context
                    ' disposed on return.
                    Return objContext.ValidateActions _
                                        .Where( _
                                            "it.ActionStatus = 0 And it.IsParked = False " & _
                                            "And it.ValidateGuidance.ValidatePollingID <> @incompletepollid", _
                                            New ObjectParameter("incompletepollid", objCurrentIncompleteGUID) _
                                         ) _
                                        .ToList()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetOutstandingValidateActions", ex))
            End Try
        End Function


        ''' <summary>
        ''' Gets all ValidateActions that have an outstanding action type
        ''' </summary>
        Public Shared Function GetOutstandingRefDocValidateActions(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid) As List(Of ValidateAction)
            Try
                Dim lstValidateAction As List(Of ValidateAction)
                Dim xnsBase As XNamespace = XNamespace.Get("")
                Dim xnRefDoc As XName = xnsBase.GetName("RefDoc")

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Only actions whose guidance flag is UPDATE_DVAL_ADDED, UPDATE_DVAL_UPDATED
                    ' or UPDATE_SVAL_MODIFIED are read; the RefDoc test is done afterwards in
                    ' memory because it needs the XML.
                    lstValidateAction = (From a As ValidateAction In objContext.ValidateActions _
                                        Where _
                                            (a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And
                                             a.IsParked = False And
                                             a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID) _
                                            And
                                            (a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_DVAL_ADDED Or
                                             a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_DVAL_UPDATED Or
                                             a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_SVAL_MODIFIED) _
                                        ).ToList()


                End Using
                'Keep only RefDoc Validate Actions
                lstValidateAction.RemoveAll(Function(a)
                                                ' RemoveAll deletes an action when the predicate
                                                ' returns True, so returning False is what keeps it.
                                                Try
                                                    Dim objXE As XElement = XElement.Parse(a.AdditionalInfo)
                                                    ' VB's Value extension gives the text of the first
                                                    ' RefDoc element, or Nothing when there is none, so
                                                    ' only a RefDoc of exactly "1" keeps the action.
                                                    If objXE.Elements(xnRefDoc).Value = "1" Then
                                                        Return False
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                                ' Actions with empty or malformed AdditionalInfo
                                                ' fail to parse, the error is swallowed, and they
                                                ' are removed along with those whose RefDoc is not
                                                ' "1".
                                                Return True
                                            End Function)

                Return (lstValidateAction)

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetOutstandingValidateActions", ex))
            End Try
        End Function


        ''' <summary>
        ''' Gets all ValidateActions that have an outstanding action type
        ''' </summary>
        Public Overloads Shared Function GetOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal dicItems As Dictionary(Of Guid, Boolean), ByVal objCurrentIncompleteGUID As Guid) As List(Of ValidateAction)
            Dim bIsBasedOnOfficeMaster As Boolean
            Dim lstAllValidateActions As List(Of ValidateAction) = New List(Of ValidateAction)
            Dim lstValidateAction As List(Of ValidateAction)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' One query is sent per dictionary entry and the results are concatenated, so
                    ' an action matching two keys, for example as ItemID of one and ParentEntityID
                    ' of another, appears twice; an empty dictionary returns an empty list.
                    For Each kvpItem As KeyValuePair(Of Guid, Boolean) In dicItems
                        lstValidateAction = New List(Of ValidateAction)
                        Dim pEntityID As Guid = kvpItem.Key
                        bIsBasedOnOfficeMaster = kvpItem.Value
                        Dim pExpectedSourceType As Integer
                        ' The dictionary value only chooses the source: True selects OfficeMaster
                        ' guidance and False selects QUAVOVEX. IsParked is not part of this query,
                        ' so parked actions are returned as well.
                        If bIsBasedOnOfficeMaster Then
                            pExpectedSourceType = Convert.ToInt32(SourceType.OfficeMaster)
                        Else
                            pExpectedSourceType = Convert.ToInt32(SourceType.QUAVOVEX)
                        End If

                        ' The source type compared here is chosen per entry, so entries in one
                        ' call can select different sources.
                        lstValidateAction = objContext.ValidateActions _
                                                .Where(Function(a) a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending _
                                                       And (a.ItemID = pEntityID Or a.ParentEntityID = pEntityID) _
                                                       And a.ValidateGuidance.SourceType = pExpectedSourceType _
                                                       And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID) _
                                                .ToList()
                        If lstValidateAction.Count > 0 Then
                            lstAllValidateActions.AddRange(lstValidateAction)
                        End If
                    Next
                End Using
                Return (lstAllValidateActions)
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetOutstandingValidateActions", ex))
            End Try
        End Function

        ''' <summary>
        ''' Gets all ValidateActions that have an outstanding action type
        ''' </summary>
        Public Shared Function GetOutstandingValidateActionsByItemID(ByVal strConnectionUrl As String, ByVal objItemID As Guid, ByVal bIncludeChildItemsValidateActions As Boolean, ByVal bIsBasedOnOfficeMaster As Boolean, ByVal objCurrentIncompleteGUID As Guid) As List(Of ValidateAction)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim lstValidateAction As List(Of ValidateAction)
                    Dim strWhereClause As String
                    Dim intSourceType As Integer
                    ' The flag picks the source type for the whole call: True compares with 2,
                    ' False with 1.
                    If bIsBasedOnOfficeMaster Then
                        intSourceType = Convert.ToInt32(SourceType.OfficeMaster)
                    Else
                        intSourceType = Convert.ToInt32(SourceType.QUAVOVEX)
                    End If
                    If bIncludeChildItemsValidateActions Then
                        ' With children the item ID is matched against ItemID, ParentKeywordID and
                        ' ParentEntityID, and parked actions are left out.
                        strWhereClause = "it.ActionStatus = 0 And it.IsParked = False And it.ValidateGuidance.ValidatePollingID <> @incompletepollid And it.ValidateGuidance.SourceType = @sourcetype And (it.ItemID = @id Or it.ParentKeywordID = @id Or it.ParentEntityID = @id) "
                        lstValidateAction = objContext.ValidateActions.Where( _
                                                strWhereClause, _
                                                New ObjectParameter("id", objItemID), New ObjectParameter("sourcetype", intSourceType), New ObjectParameter("incompletepollid", objCurrentIncompleteGUID) _
                                                ) _
                                            .ToList()
                    Else
                        ' This branch has no IsParked test, so parked actions on the item itself
                        ' are returned as well.
                        lstValidateAction = objContext.ValidateActions.Where( _
                                                "it.ActionStatus = 0 And it.ValidateGuidance.SourceType = @sourcetype And it.ValidateGuidance.ValidatePollingID <> @incompletepollid And it.ItemID = @id", _
                                                New ObjectParameter("id", objItemID), New ObjectParameter("sourcetype", intSourceType), New ObjectParameter("incompletepollid", objCurrentIncompleteGUID) _
                                             ) _
                                            .ToList()
                    End If

                    Return lstValidateAction
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetOutstandingValidateActions", ex))
            End Try
        End Function
        ''' <summary>
        ''' Get a list of outstanding UpdateIDs
        ''' </summary>
        Public Shared Function GetOutstandingUpdateIDs(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid) As List(Of Guid)
            Dim lstUpdateIDs As List(Of Guid) = New List(Of Guid)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' A null UpdateID becomes Guid.Empty and is added, so the list may contain
                    ' Guid.Empty once.
                    Dim qUpdateIDs As IQueryable(Of Nullable(Of Guid)) = objContext.ValidateActions.Where(Function(a) a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And a.IsParked = False And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID).Select(Function(a) a.ValidateGuidance.UpdateID).Distinct()
                    For Each objUpdateID As Nullable(Of Guid) In qUpdateIDs
                        lstUpdateIDs.Add(objUpdateID.GetValueOrDefault)
                    Next

                End Using
                Return lstUpdateIDs
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetOutstandingValidateActions", ex))
            End Try
        End Function


        ''' <summary>
        ''' Get a list of SourceItemIDs for added clauses where the ParentSystemOrPrelimID is the Prelim Classification Item ID.
        ''' </summary>
        Public Shared Function GetPrelimAddedClauseSourceIDs(ByVal strConnectionUrl As String, ByVal objPrelimClassificationItemID As Guid, ByVal objCurrentIncompleteGUID As Guid) As List(Of Guid)
            Try
                Dim lstAddedClauseSourceID As List(Of Guid)
                Dim xnsBase As XNamespace = XNamespace.Get("")
                Dim xnSourceID As XName = xnsBase.GetName("SourceID")
                lstAddedClauseSourceID = New List(Of Guid)
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Unlike the other prelim queries this one has no status or parked test, and
                    ' Distinct works on the whole AdditionalInfo text, so two actions with
                    ' identical XML yield one ID.
                    Dim qSourceIDs As IQueryable(Of String) = objContext.ValidateActions _
                                        .Where(Function(a) a.ParentSystemOrPrelimID = objPrelimClassificationItemID _
                                       And a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_NEW _
                                       And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID _
                                       ).Select(Function(a) a.AdditionalInfo).Distinct()

                    For Each strAdditionalInfo As String In qSourceIDs
                        If Not String.IsNullOrEmpty(strAdditionalInfo) Then
                            Dim xeAddInfo As XElement = XElement.Parse(strAdditionalInfo)
                            ' When SourceID is missing, Value gives Nothing and Guid.Parse throws,
                            ' which fails the whole call with a LorviVanException.
                            lstAddedClauseSourceID.Add(Guid.Parse(xeAddInfo.Elements(xnSourceID).Value))
                        End If
                    Next
                    Return lstAddedClauseSourceID
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetPrelimAddedClauseSourceIDs", ex))
            End Try
        End Function


        ''' <summary>
        ''' Get a list of XML entries from AdditionalInfo where the ParentSystemOrPrelimID is the Prelim Classification Item ID
        ''' </summary>
        Public Shared Function GetPendingPrelimAddedClauseInfo(ByVal strConnectionUrl As String, ByVal objPrelimClassificationItemID As Guid, ByVal objCurrentIncompleteGUID As Guid) As List(Of XElement)
            Try
                Dim lstAddedClauseInfo As List(Of XElement) = New List(Of XElement)
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The query is only composed here; it runs when GetPendingAddedXML enumerates
                    ' it, which must happen before the Using block disposes the context.
                    Dim qValidateActions As IQueryable(Of ValidateAction) = objContext.ValidateActions _
                                        .Where(Function(a) a.ParentSystemOrPrelimID = objPrelimClassificationItemID _
                                               And a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_NEW _
                                               And a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And a.IsParked = False _
                                               And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID)
                    lstAddedClauseInfo = GetPendingAddedXML(qValidateActions)
                End Using
                Return lstAddedClauseInfo
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetPrelimAddedClauseInfo", ex))
            End Try
        End Function


        ''' <summary>
        ''' Get a list of XML entries from AdditionalInfo for added clauses pending flag.
        ''' </summary>
        Public Shared Function GetAllPendingPrelimAddedClauseInfo(ByVal strConnectionUrl As String, ByVal objCurrentIncompleteGUID As Guid) As List(Of XElement)
            Try
                Dim lstAddedClauseInfo As List(Of XElement) = New List(Of XElement)
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Same filter as the per-prelim method without the ParentSystemOrPrelimID
                    ' test, so added clauses under every prelim are returned.
                    Dim qValidateActions As IQueryable(Of ValidateAction) = objContext.ValidateActions _
                                        .Where(Function(a) a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_NEW _
                                               And a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And a.IsParked = False _
                                               And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID)

                    lstAddedClauseInfo = GetPendingAddedXML(qValidateActions)
                End Using
                Return lstAddedClauseInfo
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetPrelimAddedClauseInfo", ex))
            End Try
        End Function

        ''' <summary>
        ''' Get XML from validate action additional info
        ''' </summary>
        Private Shared Function GetPendingAddedXML(ByVal objResult As Object) As List(Of XElement)
            ' The argument is typed Object but enumerated as ValidateAction, so it must be a
            ' sequence of ValidateAction from a context that is still open, since references may
            ' be loaded during the loop.
            Dim xeAddInfo As XElement
            Dim lstAddedClauseInfo As List(Of XElement)
            Dim xsBase As XNamespace = XNamespace.Get("")
            Dim xnSourceType As XName = xsBase.GetName("SourceType")
            Dim xnParentSystemOrPrelimID As XName = xsBase.GetName("ParentSystemOrPrelimID")
            Try

                lstAddedClauseInfo = New List(Of XElement)
                For Each objAction As ValidateAction In objResult
                    ' Actions with empty AdditionalInfo produce no entry, so the result can be
                    ' shorter than the number of matching actions.
                    If Not String.IsNullOrEmpty(objAction.AdditionalInfo) Then
                        xeAddInfo = XElement.Parse(objAction.AdditionalInfo)
                        If Not objAction.ValidateGuidanceReference.IsLoaded Then
                            objAction.ValidateGuidanceReference.Load()
                        End If
                        ' Each parsed element gains SourceType and ParentSystemOrPrelimID
                        ' children, so callers get the clause data and where it came from in one
                        ' element; a null parent is written as Guid.Empty.
                        xeAddInfo.Add(New XElement(xnSourceType, objAction.ValidateGuidance.SourceType))
                        xeAddInfo.Add(New XElement(xnParentSystemOrPrelimID, objAction.ParentSystemOrPrelimID.GetValueOrDefault()))
                        lstAddedClauseInfo.Add(xeAddInfo)
                    End If
                Next
                Return lstAddedClauseInfo
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Accept a ValidateAction.
        ''' </summary>
        Public Shared Function AcceptAction(ByVal objContext As emSpecification, ByVal objItemID As Guid, ByVal bAcceptAllChildren As Boolean, ByVal objCurrentIncompleteGUID As Guid, ByVal bCommitToDB As Boolean, Optional ByVal strSourceOrOfficeMasterIDForPendingAddedClause As String = "") As Boolean
            Try
                ' Passes the Accepted status; any failure reaches the caller as a
                ' LorviVanException after logging.
                Return AcceptOrRejectValidateAction(objContext, objItemID, bAcceptAllChildren, objCurrentIncompleteGUID, bCommitToDB, DorvaBex.ValidateAction.ValidateActionStatus.Accepted, strSourceOrOfficeMasterIDForPendingAddedClause)
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error accepting action", ex))
            End Try
        End Function

        ''' <summary>
        ''' Reject a ValidateAction.
        ''' </summary>
        Public Shared Function RejectAction(ByVal objContext As emSpecification, ByVal objItemID As Guid, ByVal bAcceptAllChildren As Boolean, ByVal objCurrentIncompleteGUID As Guid, ByVal bCommitToDB As Boolean, Optional ByVal strSourceOrOfficeMasterIDForPendingAddedClause As String = "") As Boolean
            Try
                ' Same path as AcceptAction with the Rejected status.
                Return AcceptOrRejectValidateAction(objContext, objItemID, bAcceptAllChildren, objCurrentIncompleteGUID, bCommitToDB, DorvaBex.ValidateAction.ValidateActionStatus.Rejected, strSourceOrOfficeMasterIDForPendingAddedClause)
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error rejecting action", ex))
            End Try
        End Function

        ''' <summary>
        ''' Sets every matching action to intStatus in the caller's context and passes each
        ''' guidance's LastModifiedDate to the keyword or entity repository according to the flag
        ''' type. Changes are saved only when bCommitToDB is True.
        ''' </summary>
        Private Shared Function AcceptOrRejectValidateAction( _
            ByVal objContext As emSpecification, _
            ByVal objItemID As Guid, _
            ByVal bAcceptAllChildren As Boolean, _
            ByVal objCurrentIncompleteGUID As Guid, _
            ByVal bCommitToDB As Boolean, _
            ByVal intStatus As Integer, _
            ByVal strSourceOrOfficeMasterIDForPendingAddedClause As String _
        ) As Boolean

            Try
                Dim objResult As Object = Nothing
                ' An empty pending-clause ID selects actions by item; a non-empty one selects a
                ' single added clause under a prelim by searching its AdditionalInfo.
                If String.IsNullOrEmpty(strSourceOrOfficeMasterIDForPendingAddedClause) Then
                    Dim strWhereClause As String = ""
                    If bAcceptAllChildren Then
                        ' With children, parked actions are included and the ID is also tested as
                        ' ParentEntityID and ParentSystemOrPrelimID, so accepting a system or
                        ' entity resolves everything filed under it.
                        strWhereClause = "it.ActionStatus = 0 And it.ValidateGuidance.ValidatePollingID <> @incompletepollid " & _
                                        "And (it.ItemID = @id Or it.ParentEntityID = @id " & _
                                        "Or it.ParentSystemOrPrelimID = @id)"
                    Else
                        ' Without children only non-parked actions on the item itself are
                        ' resolved.
                        strWhereClause = "it.ActionStatus = 0 And it.IsParked = False And it.ValidateGuidance.ValidatePollingID <> @incompletepollid " & _
                                        "And (it.ItemID = @id)"
                    End If
                    ' Ordering by the guidance date means the repository updates run oldest first,
                    ' so for one item the last call receives the newest date.
                    objResult = objContext.ValidateActions _
                                        .Where( _
                                            strWhereClause, _
                                            New ObjectParameter("id", objItemID), _
                                            New ObjectParameter("incompletepollid", objCurrentIncompleteGUID) _
                                         ) _
                                        .OrderBy("it.ValidateGuidance.LastModifiedDate")
                Else
                    ' Contains is a substring test on the XML text, so any added clause whose
                    ' AdditionalInfo includes the given ID string anywhere is resolved.
                    objResult = From a As ValidateAction In objContext.ValidateActions _
                                Where _
                                    (a.ParentSystemOrPrelimID = objItemID) _
                                    And (a.AdditionalInfo.Contains(strSourceOrOfficeMasterIDForPendingAddedClause)) _
                                    And (a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_NEW) _
                                    And (a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending) And (a.IsParked = False) _
                                    And (a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID) _
                                Order By a.ValidateGuidance.LastModifiedDate

                End If


                Dim intType As Nullable(Of Integer)
                ' The query runs here, on the caller's context, so every resolved action is
                ' tracked there for the later SaveChanges.
                For Each objValidateAction As ValidateAction In objResult
                    objValidateAction.ActionStatus = intStatus
                    objContext.ApplyCurrentValues("ValidateActions", objValidateAction)

                    If Not objValidateAction.ValidateGuidanceReference.IsLoaded Then
                        objValidateAction.ValidateGuidanceReference.Load()
                    End If
                    ' A Nothing flag type matches no Case, so such an action changes status but
                    ' triggers no date update.
                    intType = objValidateAction.ValidateGuidance.ValidateFlagType
                    Select Case intType
                        Case ActionType.UPDATE_CI_CHANGED, _
                            ActionType.UPDATE_CI_ADDED, _
                            ActionType.UPDATE_CI_RENAMED, _
                            ActionType.UPDATE_CI_MOVED, _
                            ActionType.UPDATE_CI_REMOVED, _
                            ActionType.UPDATE_SVAL_MODIFIED, _
                            ActionType.UPDATE_DVAL_UPDATED, _
                            ActionType.UPDATE_DVAL_ADDED, _
                            ActionType.UPDATE_DVAL_REMOVED
                            ' Item-level flag types update the keyword's last validated date with
                            ' the guidance date.
                            KeywordRepository.UpdateLastValidatedDate(objContext, objValidateAction.ItemID, objValidateAction.ValidateGuidance.LastModifiedDate)
                        ' GUID changes deliberately update no date; the status change above is the
                        ' only effect.
                        Case ActionType.UPDATE_GUID_CHANGE

                        Case ActionType.UPDATE_CLS_REMOVED, _
                            ActionType.UPDATE_CLS_RENAMED, _
                            ActionType.UPDATE_CLS_RENUMBERED, _
                            ActionType.UPDATE_CLS_NEW, _
                            ActionType.UPDATE_CLS_RECLASSIFIED_OLD, _
                            ActionType.UPDATE_CLS_RECLASSIFIED_NEW
                            ' Classification flag types update the entity's last validated date
                            ' instead.
                            EntityRepository.UpdateLastValidatedDate(objContext, objValidateAction.ItemID, objValidateAction.ValidateGuidance.LastModifiedDate)

                    End Select
                Next
                ' With bCommitToDB False the changes stay pending in objContext and the caller
                ' must save them.
                If bCommitToDB Then
                    objContext.SaveChanges()
                End If
                ' True is returned even when no action matched, so the result does not say whether
                ' anything was resolved.
                Return True
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                ' The bare Throw keeps the original stack; AcceptAction and RejectAction wrap it
                ' in a LorviVanException.
                Throw

            End Try
        End Function

        ''' <summary>
        ''' Updates the Notation of all pending Actions
        ''' </summary>
        Public Shared Sub UpdateActionNotation(ByVal objContext As emSpecification, ByVal strOldNumber As String, ByVal strNewNumber As String, ByVal bCommitChanges As Boolean)
            Try
                ' Matches the old notation exactly, with no status, parked or polling filter, so
                ' resolved actions are renumbered too.
                Dim objResult As IQueryable(Of ValidateAction) = (From a As ValidateAction In objContext.ValidateActions _
                                Where (a.ParentSystemOrPrelimNotation = strOldNumber))

                For Each objValidateAction As ValidateAction In objResult
                    objValidateAction.ParentSystemOrPrelimNotation = strNewNumber
                Next
                ' Without bCommitChanges the new notations remain unsaved in the caller's context.
                If bCommitChanges Then
                    objContext.SaveChanges()
                End If
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting UpdateActionNotation", ex))
            End Try
        End Sub

        ''' <summary>
        ''' Get ValidateActions for an Entity and set IsParked property to True
        ''' </summary>
        Public Overloads Shared Function ParkItemActions(ByVal objContext As emSpecification, ByVal objItemID As Guid, ByVal objCurrentIncompleteGUID As Guid, Optional ByVal bParkChildItems As Boolean = True) As Boolean
            Try
                ' Parking covers child actions by default because bParkChildItems defaults to
                ' True.
                Return ParkUnParkItemActions(objContext, objItemID, objCurrentIncompleteGUID, bParkChildItems, True)
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Get ValidateActions for an Entity and set IsParked property to False
        ''' </summary>
        Public Overloads Shared Function UnparkItemActions(ByVal objContext As emSpecification, ByVal objItemID As Guid, ByVal objCurrentIncompleteGUID As Guid, Optional ByVal bParkChildItems As Boolean = True) As Boolean
            Try
                Return ParkUnParkItemActions(objContext, objItemID, objCurrentIncompleteGUID, bParkChildItems, False)
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Get ValidateActions for an Entity and set IsParked property
        ''' </summary>
        Private Overloads Shared Function ParkUnParkItemActions(ByVal objContext As emSpecification, ByVal objEntityID As Guid, ByVal objCurrentIncompleteGUID As Guid, ByVal bParkChildItems As Boolean, ByVal bPark As Boolean) As Boolean
            Try
                Dim strWhereClause As String = ""
                ' The child form matches actions whose ItemID or ParentEntityID is the entity.
                If bParkChildItems Then
                    strWhereClause = "it.ValidateGuidance.ValidatePollingID <> @incompletepollid And (it.ItemID = @id Or it.ParentEntityID = @id)"
                Else
                    strWhereClause = "it.ValidateGuidance.ValidatePollingID <> @incompletepollid And it.ItemID = @id"
                End If
                ' There is no status filter, so resolved actions are parked or unparked as well as
                ' pending ones.
                Dim lstValidateActions As List(Of ValidateAction) = objContext.ValidateActions.Where(strWhereClause, New ObjectParameter("id", objEntityID), New ObjectParameter("incompletepollid", objCurrentIncompleteGUID)).ToList()

                For Each objValidateAction As ValidateAction In lstValidateActions
                    objValidateAction.IsParked = bPark
                    objContext.ApplyCurrentValues("ValidateActions", objValidateAction)
                Next
                ' Returns whether any action matched; nothing is saved here, so the caller must
                ' call SaveChanges on its context.
                Return lstValidateActions.Count > 0

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Checks if an Entity has an outstanding Renumber action
        ''' </summary>
        Public Overloads Shared Function EntityHasOutstandingRenumberAction(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objCurrentIncompleteGUID As Guid) As Boolean
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Opens its own context and delegates to the private overload, which other
                    ' methods call with an existing context.
                    Return EntityHasOutstandingRenumberAction(objContext, objEntityID, objCurrentIncompleteGUID)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetPrelimAddedClauseInfo", ex))
            End Try
        End Function


        ''' <summary>
        ''' Checks if Entity has an outstanding Renumber action
        ''' </summary>
        Private Overloads Shared Function EntityHasOutstandingRenumberAction(ByVal objContext As emSpecification, ByVal objEntityID As Guid, ByVal objCurrentIncompleteGUID As Guid) As Boolean
            Try
                ' Renumbered and reclassified-new flags both count as a renumber here, and
                ' GetNewNotationForValidatedEntity reads the same two flags.
                Return objContext.ValidateActions.Where(Function(a) ((a.ItemID = objEntityID) _
                                         And ((a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_RENUMBERED) _
                                        Or (a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_RECLASSIFIED_NEW)) _
                                        And (a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending) And (a.IsParked = False) _
                                        And (a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID))).Any()
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetPrelimAddedClauseInfo", ex))
            End Try
        End Function


        ''' <summary>
        ''' The purpose of this function is to duplicate the Entity's pending non-parked ValidateActions in a new parent system.
        ''' This is required for occurrences in dependent systems when a renumber action has taken place in the master file and affects occurrences in a dependent system.
        ''' We will not be able to set the ParentSystemOrPrelimID of the ValidateActions of the item until the reference is accepted and posted.
        ''' These actions will however be resolved by the renumber validate action once the renumber is resolved. 
        ''' </summary>
        Public Shared Function DuplicateEntityActionsInLinkingSystem(ByVal objContext As emSpecification, ByVal objEntityID As Guid, ByVal objNewParentSystemOrPrelimID As Guid, ByVal bCommitToDB As Boolean) As Integer
            Try
                ' Any action, whatever its status, already under the new parent for this entity or
                ' its children means copies were made before, so nothing is added and 0 is
                ' returned.
                Dim qCheckExistingValidateEntities = objContext.ValidateActions.Where(Function(a) ((a.ItemID = objEntityID Or a.ParentEntityID = objEntityID) And a.ParentSystemOrPrelimID = objNewParentSystemOrPrelimID))
                If qCheckExistingValidateEntities.Any Then
                    Return 0
                End If

                ' Only pending, non-parked actions for the entity and its children are copied,
                ' once for each item, guidance and parent entity, so copies already made for other
                ' parents add no further copies.
                Dim lstValidateAction = objContext.ValidateActions.Where(Function(a) ((a.ItemID = objEntityID Or a.ParentEntityID = objEntityID) And a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And a.IsParked = False)).ToList() _
                                        .GroupBy(Function(a) New With {Key a.ItemID, Key a.ValidateGuidanceID, Key a.ParentEntityID}) _
                                        .Select(Function(g) g.First()).ToList()
                ' One timestamp is taken so every copy made in this call has the same created and
                ' modified dates.
                Dim objTimeNow As Date = Date.Now

                If lstValidateAction IsNot Nothing Then

                    For Each objValidateAction In lstValidateAction
                        Dim newAction As New ValidateAction
                        With newAction
                            .ValidateActionID = Guid.NewGuid()
                            .ItemID = objValidateAction.ItemID
                            ' Copied values are pending and not parked because of the filter
                            ' above.
                            .ActionStatus = objValidateAction.ActionStatus
                            .AdditionalInfo = objValidateAction.AdditionalInfo
                            .DateCreated = objTimeNow
                            .DateLastModified = objTimeNow
                            .IsParked = objValidateAction.IsParked
                            .ParentKeywordID = objValidateAction.ParentKeywordID
                            .ParentSystemOrPrelimNotation = objValidateAction.ParentSystemOrPrelimNotation
                            .ValidateGuidanceID = objValidateAction.ValidateGuidanceID
                            .ParentEntityID = objValidateAction.ParentEntityID
                            ' The new parent is the only value that differs from the source
                            ' action, apart from the new ID and dates.
                            .ParentSystemOrPrelimID = objNewParentSystemOrPrelimID

                            If Not objValidateAction.ValidateGuidanceReference.IsLoaded Then
                                objValidateAction.ValidateGuidanceReference.Load()
                            End If
                            ' Assigning the loaded guidance links the copy to the existing
                            ' guidance row rather than creating a new one.
                            .ValidateGuidance = objValidateAction.ValidateGuidance
                        End With

                        ' Copies are only added to the caller's context; they reach the database
                        ' on the SaveChanges below or a later one by the caller.
                        objContext.AddToValidateActions(newAction)
                    Next

                    If bCommitToDB Then
                        objContext.SaveChanges()
                    End If

                    ' The count equals the number of copies added, after the grouping removed
                    ' duplicates.
                    Return lstValidateAction.Count

                End If
                Return 0
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Gets ValidateActions that have an outstanding action type for an Entity.
        ''' The ValidateGuidance SourceItemID is the best indicator on the original source which triggered the validate action.
        ''' </summary>
        Public Shared Function GetSourceIDsInEntityWithOutstandingValidateActions(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByRef bIsRenumber As Boolean, ByVal objCurrentIncompleteGUID As Guid) As List(Of Guid)
            Dim qSourceIDs As IQueryable(Of Nullable(Of Guid))

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim lstSourceID As List(Of Guid) = New List(Of Guid)
                    ' A null SourceItemID becomes Guid.Empty, so the list may contain Guid.Empty
                    ' once.
                    qSourceIDs = objContext.ValidateActions.Where(Function(a) ((a.ItemID = objEntityID Or a.ParentEntityID = objEntityID) And a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending And a.IsParked = False _
                                            And a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID)).Select(Function(a) a.ValidateGuidance.SourceItemID).Distinct()
                    For Each objSourceID As Nullable(Of Guid) In qSourceIDs
                        lstSourceID.Add(objSourceID.GetValueOrDefault)
                    Next
                    ' Runs on the same open context after the list is read, and reports its answer
                    ' through the ByRef argument.
                    bIsRenumber = EntityHasOutstandingRenumberAction(objContext, objEntityID, objCurrentIncompleteGUID)
                    Return lstSourceID
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                'throw new exception
                Throw (New LorviVanException("Error getting GetPrelimAddedClauseInfo", ex))
            End Try
        End Function


        ''' <summary>
        ''' Gets the latest renumbered Notation for the Entity by referencing the oldest addinitionalinfo
        ''' </summary>
        Public Shared Function GetNewNotationForValidatedEntity(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByRef objSourceEntityID As Guid, ByVal objCurrentIncompleteGUID As Guid) As String
            Dim strNotation As String
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    Dim xnsBase As XNamespace = XNamespace.Get("")
                    Dim xnRenumber As XName = xnsBase.GetName("Renumber")

                    ' When several renumber actions are pending, the one modified most recently
                    ' supplies the notation.
                    Dim objValidateAction As ValidateAction = objContext.ValidateActions.Where(Function(a) ((a.ItemID = objEntityID) _
                                            And ((a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_RENUMBERED) _
                                            Or (a.ValidateGuidance.ValidateFlagType = ActionType.UPDATE_CLS_RECLASSIFIED_NEW)) _
                                            And (a.ActionStatus = DorvaBex.ValidateAction.ValidateActionStatus.Pending) And (a.IsParked = False) _
                                            And (a.ValidateGuidance.ValidatePollingID <> objCurrentIncompleteGUID))) _
                                            .OrderByDescending(Function(a) a.DateLastModified).FirstOrDefault()
                    strNotation = ""
                    If objValidateAction IsNot Nothing Then
                        If Not String.IsNullOrEmpty(objValidateAction.AdditionalInfo) Then
                            Dim xeAddInfo As XElement = XElement.Parse(objValidateAction.AdditionalInfo)
                            ' VB's Value extension returns the first Renumber element's text, or
                            ' Nothing when the element is absent.
                            strNotation = xeAddInfo.Elements(xnRenumber).Value
                        End If
                        ' objSourceEntityID is written only inside this branch, so without a
                        ' matching action the caller's value is left unchanged.
                        If Not objValidateAction.ValidateGuidanceReference.IsLoaded Then
                            objValidateAction.ValidateGuidanceReference.Load()
                            objSourceEntityID = objValidateAction.ValidateGuidance.SourceItemID.GetValueOrDefault()
                        End If

                    End If
                End Using
                Return strNotation
            Catch ex As Exception
                Debug.Print("Error in GetNewNotationForValidatedEntity: " & ex.Message)
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error in GetNewNotationForValidatedEntity: " & ex.Message)
                ' Any failure is logged and reported as an empty string, the same result as an
                ' entity with no pending renumber action.
                Return ""
            End Try
        End Function


    End Class


End Namespace
