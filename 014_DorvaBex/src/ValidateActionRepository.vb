' Reads validate actions from the specification's database using one of three filters. These are a
' given parent system or prelim ID, outstanding actions tied to excluded entities, and outstanding
' actions whose parent system or prelim ID matches no entity. Each method builds a command on the
' inherited connection, maps each row through the inherited mapper, binds the result to the
' specification and marks it persisted. All three queries select the same twelve columns in the
' same order, so the mapper always sees one row shape. Exceptions are caught instead of thrown;
' Locked and Busy SQLite errors and non-SQLite exceptions are logged as warnings, and the list
' built so far is returned.
Imports System.Data
Imports DorvaBex.Factories
Imports QUAVOVEXLogging

Public Class ValidateActionRepository
    Inherits BaseRepository(Of DorvaBex.ValidateAction)

    Public Sub New(ByVal objSpec As Specification, ByVal objConn As IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

    ''' <summary>
    ''' Gets all validateactions for a given System or ProdElem
    ''' </summary>
    ''' <param name="ParentID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function GetByParentSystemPrelimID(ByVal ParentID As Guid) As IEnumerable(Of ValidateAction)
        ' Declared as a List but returned as IEnumerable; it is empty when no action has this
        ' parent or the query fails.
        Dim listTemp As New List(Of ValidateAction)
        Try
            Dim strCmd As String = "SELECT ""ValidateActionID"" , ""ItemID"" , ""ParentEntityID"" , ""ParentSystemOrPrelimID"" , ""ParentSystemOrPrelimNotation"" , ""ParentKeywordID"" , ""ValidateGuidanceID"" , ""DateCreated"" , ""DateLastModified"" , ""ActionStatus"" , ""AdditionalInfo"" , ""IsParked"" FROM ValidateAction WHERE ""ParentSystemOrPrelimID"" = @id"
            Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strCmd, m_objConnection)
                ' The Guid is bound as the @id parameter instead of being pasted into the SQL, so
                ' the provider handles its formatting.
                objCmd.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", ParentID))
                Using objReader As IDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    Dim t As ValidateAction = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), DorvaBex.ValidateAction)
                    ' Every mapped action is attached to this specification and flagged as
                    ' persisted, the same as in the other two queries.
                    t.ParentSpec = m_objSpec
                    t.IsPersisted = True
                    listTemp.Add(t)
                End While
                End Using
            End Using
        Catch oEx As SQLite.SQLiteException
            ' Locked and Busy are told apart so the warning names which kind of contention stopped
            ' the read.
            If oEx.ResultCode = SQLite.SQLiteErrorCode.Locked Then 'database is locked
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Database is locked{0}{1}", Environment.NewLine, oEx.StackTrace))
            ElseIf oEx.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Database is busy{0}{1}", Environment.NewLine, oEx.StackTrace))
            End If
        Catch ex As Exception
            ' Any other exception, including one raised while mapping a row, is logged with its
            ' stack trace but not its message.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try
        Return listTemp
    End Function

    ''' <summary>
    ''' Gets all outstanding validateactions for which ParentSystemPrelimID or ParentEntityID corresponds to a system or element that was
    ''' excluded or whose parent was excluded
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOutstandingActionsWithExcludedParentEntities() As List(Of ValidateAction)
        Dim listtemp As New List(Of ValidateAction)
        ' The OR join pairs an action with each excluded entity that matches either its parent
        ' system or prelim ID or its parent entity ID. If those two IDs point at two different
        ' excluded entities, the action comes back twice, since nothing removes duplicates. Only
        ' the directly referenced entity's Excluded flag is tested, together with ActionStatus
        ' equal to 0.
        Dim strCmd As String = "SELECT ""ValidateActionID"" , ""ItemID"" , ""ParentEntityID"" , ""ParentSystemOrPrelimID"" , ""ParentSystemOrPrelimNotation"" , ""ParentKeywordID"" , ""ValidateGuidanceID"" , ""DateCreated"" , ""DateLastModified"" , ""ActionStatus"" , ""AdditionalInfo"" , ""IsParked"" FROM ValidateAction JOIN Entity ON ValidateAction.ParentSystemOrPrelimID=Entity.EntityID OR ValidateAction.ParentEntityID=Entity.EntityID WHERE Entity.Excluded = 1 AND ValidateAction.ActionStatus = 0"

        Try
            Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strCmd, m_objConnection)
                Using objReader As IDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    ' The mapper reads the twelve listed columns from the joined row. The Entity
                    ' columns are not selected, so they never reach the object.
                    Dim t As ValidateAction = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), DorvaBex.ValidateAction)
                    t.ParentSpec = m_objSpec
                    t.IsPersisted = True
                    listtemp.Add(t)
                End While
                End Using
            End Using
        Catch oEx As SQLite.SQLiteException
            If oEx.ResultCode = SQLite.SQLiteErrorCode.Locked Then 'database is locked
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Database is locked{0}{1}", Environment.NewLine, oEx.StackTrace))
            ElseIf oEx.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Database is busy{0}{1}", Environment.NewLine, oEx.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        ' Empty when no outstanding action touches an excluded entity or when the query fails
        ' partway, in which case earlier rows are kept.
        Return listtemp
    End Function

    ''' <summary>
    ''' Gets all outstanding validateactions whose ParentSystemPrelimIDs point to entities that no longer exist in the spec
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOutstandingOrphanedValidateActions() As List(Of ValidateAction)
        Dim listtemp As New List(Of ValidateAction)
        ' An action counts as orphaned when its ParentSystemOrPrelimID does not appear among
        ' Entity.EntityID values; ParentEntityID is not checked. Under SQL NOT IN rules, an action
        ' whose ParentSystemOrPrelimID is NULL is never returned, and a NULL EntityID anywhere in
        ' Entity empties the whole result.
        Dim strCmd As String = "SELECT ""ValidateActionID"", ""ItemID"", ""ParentEntityID"", ""ParentSystemOrPrelimID"", ""ParentSystemOrPrelimNotation"" , ""ParentKeywordID"" , ""ValidateGuidanceID"" , ""DateCreated"" , ""DateLastModified"" , ""ActionStatus"" , ""AdditionalInfo"" , ""IsParked"" FROM ValidateAction WHERE ParentSystemOrPrelimID NOT IN (SELECT EntityID FROM Entity) AND ActionStatus = 0"

        Try
            Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strCmd, m_objConnection)
                Using objReader As IDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    Dim t As ValidateAction = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), DorvaBex.ValidateAction)
                    t.ParentSpec = m_objSpec
                    t.IsPersisted = True
                    listtemp.Add(t)
                End While
                End Using
            End Using
        Catch oEx As SQLite.SQLiteException
            If oEx.ResultCode = SQLite.SQLiteErrorCode.Locked Then 'database is locked
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Database is locked{0}{1}", Environment.NewLine, oEx.StackTrace))
            ElseIf oEx.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Database is busy{0}{1}", Environment.NewLine, oEx.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("ValidateActionRepository.GetByParentSystemPrelimID() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        ' The list holds only outstanding orphans, those with ActionStatus 0, loaded before any
        ' error.
        Return listtemp
    End Function

End Class
