' Reads rows of the LinkEntityToParentSystem table into EntityParentSystemLinkInfo objects over a
' shared connection. Rows can be selected by system ID, by entity ID, through a predicate, or as
' links still included for entities marked excluded. Every returned item is given this
' repository's Specification as ParentSpec and has IsPersisted set to True. The ID lookups build
' an IN list of blob literals, run it through ConnectionFactory, and map each row with the mapper
' factory. Database errors are caught and logged as warnings rather than rethrown, so callers get
' only the rows read before the failure.
Imports System.Data
Imports System.Data.SQLite
Imports DorvaBex.Factories
Imports QUAVOVEXLogging

''' <summary>
''' m_objSpec supplies both the connection URL and each item's ParentSpec, and m_objConnection is
''' used by every query.
''' </summary>
Public Class EntityParentSystemLinkInfoRepository
    Inherits BaseRepository(Of EntityParentSystemLinkInfo)


    Public Sub New(ByVal objSpec As Specification,
                   ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

    ''' <summary>
    ''' Hides the base GetAll for this type so that each item the base filter returns also gets
    ''' ParentSpec set to this repository's Specification and IsPersisted set to True.
    ''' </summary>
    Public Overloads Function GetAll(predicate As Func(Of EntityParentSystemLinkInfo, Boolean)) As List(Of EntityParentSystemLinkInfo)

        Dim items = MyBase.GetAll(predicate)
        For Each item In items
            item.ParentSpec = m_objSpec
            item.IsPersisted = True
        Next
        Return items
    End Function

    Public Function GetBySystemId(ByVal systemIds As Guid()) As EntityParentSystemLinkInfo()
        Dim strSQL As String             'SQL query statement
        Dim lstItems As New List(Of EntityParentSystemLinkInfo)
        Dim systemIdsClause As String
        Dim sbSystemIdsClause As New Text.StringBuilder
        ' Each GUID becomes a SQLite blob literal followed by ", ", so for two IDs A and B the
        ' builder holds "A, B, " before trimming.
        For Each systemId In systemIds
            Dim systemIdClause As String = ConvertGuidToSqlLiteBlob(systemId) & ", "
            sbSystemIdsClause.Append(systemIdClause)
        Next
        ' Trim drops the trailing space and TrimEnd then drops the last comma, leaving "A, B" for
        ' the IN list. The IDs are written into the SQL text as literals, not bound as parameters.
        systemIdsClause = sbSystemIdsClause.ToString.Trim.TrimEnd(",")
        strSQL = String.Format("SELECT ""EntityID"", ""SystemID"", ""IsExcluded"" FROM ""LinkEntityToParentSystem"" WHERE ""SystemID"" IN ({0})", systemIdsClause)

        'Run the query
        Try
            ' The command is built from the spec's URL and the shared connection, and both the
            ' command and the reader are disposed once the loop ends.
            Using objCommand As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                Using objDR As IDataReader = objCommand.ExecuteReader()
                While objDR.Read
                    ' Each row is mapped by the factory, then tied to this spec and marked as
                    ' already stored.
                    Dim linkEntityToParentSystem As EntityParentSystemLinkInfo = m_bizObjMapperFactory.MapEntityParentSystemLinkInfo(objDR)
                    linkEntityToParentSystem.ParentSpec = m_objSpec
                    linkEntityToParentSystem.IsPersisted = True
                    lstItems.Add(linkEntityToParentSystem)
                End While
                End Using
            End Using
        Catch objExcept As SQLiteException
            ' Only the Locked and Busy result codes are logged, and any other SQLite error is
            ' caught without a log entry. In every case the method still returns the rows added
            ' before the failure.
            If objExcept.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfoRepository.GetBySystemId() - Database is locked{0}{1}", Environment.NewLine, objExcept.StackTrace))
            ElseIf objExcept.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfoRepository.GetBySystemId() - Database is busy{0}{1}", Environment.NewLine, objExcept.StackTrace))
            End If
        Catch objExcept As Exception
            ' Any non-SQLite failure is logged with its stack trace and then swallowed.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfoRepository.GetBySystemId() - Exception thrown{0}{1}", Environment.NewLine, objExcept.StackTrace))
        End Try

        Return lstItems.ToArray()
    End Function
    Public Function GetByEntityIds(ByVal entityIds As Guid()) As EntityParentSystemLinkInfo()
        Dim strSQL As String             'SQL query statement
        Dim lstItems As New List(Of EntityParentSystemLinkInfo)
        ' Unlike GetBySystemId, the IN list is built inside the Try, so a failure while converting
        ' IDs is logged instead of reaching the caller.
        Try
            Dim sbEntityIdsClause As New Text.StringBuilder
            For Each entityId In entityIds
                Dim entityIdClause As String = ConvertGuidToSqlLiteBlob(entityId) & ", "
                sbEntityIdsClause.Append(entityIdClause)
            Next
            Dim entityIdsClause = sbEntityIdsClause.ToString.Trim.TrimEnd(",")
            strSQL = String.Format("SELECT ""EntityID"", ""SystemID"", ""IsExcluded"" FROM ""LinkEntityToParentSystem"" WHERE ""EntityID"" IN ({0})", entityIdsClause)

            'Run the query
            Using objCommand As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                Using objDR As IDataReader = objCommand.ExecuteReader()
                    While objDR.Read
                        Dim linkEntityToParentSystem As EntityParentSystemLinkInfo = m_bizObjMapperFactory.MapEntityParentSystemLinkInfo(objDR)
                        linkEntityToParentSystem.ParentSpec = m_objSpec
                        linkEntityToParentSystem.IsPersisted = True
                        lstItems.Add(linkEntityToParentSystem)
                    End While
                End Using
            End Using
        Catch objExcept As SQLiteException
            If objExcept.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfoRepository.GetByEntityIds() - Database is locked{0}{1}", Environment.NewLine, objExcept.StackTrace))
            ElseIf objExcept.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfoRepository.GetByEntityIds() - Database is busy{0}{1}", Environment.NewLine, objExcept.StackTrace))
            End If
        Catch objExcept As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfoRepository.GetByEntityIds() - Exception thrown{0}{1}", Environment.NewLine, objExcept.StackTrace))
        End Try

        Return lstItems.ToArray()
    End Function
    Public Function GetOrphanedLinks() As EntityParentSystemLinkInfo()
        Dim strSQL As String             'SQL query statement
        ' Selects links not marked excluded whose entity is marked excluded. EntityID is qualified
        ' because both joined tables have that column.
        strSQL = "SELECT ""LinkEntityToParentSystem"".""EntityID"", ""SystemID"", ""IsExcluded"" FROM LinkEntityToParentSystem JOIN Entity ON LinkEntityToParentSystem.EntityID=Entity.EntityID WHERE LinkEntityToParentSystem.IsExcluded = 0 AND Entity.Excluded = 1"
        Dim lstItems As New List(Of EntityParentSystemLinkInfo)

        Try
            Using objCommand As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                Using objDR As IDataReader = objCommand.ExecuteReader()
                While objDR.Read
                    ' Maps through the generic MapBusinessObject and then casts, and TryCast gives
                    ' Nothing if the mapper returns another type.
                    Dim lnkToParentSys As EntityParentSystemLinkInfo = TryCast(m_bizObjMapperFactory.MapBusinessObject(objDR), EntityParentSystemLinkInfo)
                    lnkToParentSys.ParentSpec = m_objSpec
                    lnkToParentSys.IsPersisted = True
                    lstItems.Add(lnkToParentSys)
                End While
                End Using
            End Using
        Catch objExcept As SQLiteException
            If objExcept.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfo.GetOrphanedLinks() - Database is locked{0}{1}", Environment.NewLine, objExcept.StackTrace))
            ElseIf objExcept.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfo.GetOrphanedLinks() - Database is busy{0}{1}", Environment.NewLine, objExcept.StackTrace))
            End If
        Catch objExcept As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("EntityParentSystemLinkInfo.GetOrphanedLinks() - Exception thrown{0}{1}", Environment.NewLine, objExcept.StackTrace))
        End Try

        Return lstItems.ToArray
    End Function
End Class
