' Reads keyword-to-entity link rows from the LinkKeywordToEntity table into KeywordLinkInfo
' objects, filtered by parent keyword or by child entity, for one GUID or many. The single-GUID
' methods bind the value as the @id1 parameter. The multi-GUID methods convert each GUID with
' ConvertGuidToSqlLiteBlob and write the results directly into an IN list. Every method then runs
' the same loop: map each reader row with the inherited mapper, attach the repository's spec, mark
' the object persisted and collect it. Query failures are logged by result code and not rethrown,
' so the returned array may be empty or hold only the rows read before the error.
Imports System.Data.SQLite
Imports System.Diagnostics.CodeAnalysis
Imports DorvaBex.Factories

Public Class KeywordLinkInfoRepository
  Inherits BaseRepository(Of KeywordLinkInfo)

#Region " Fields "

#End Region

#Region " Constructors "

  ''' <summary>
  ''' The base repository receives both arguments; this class keeps no state of its own.
  ''' </summary>
  Public Sub New(ByVal objSpec As Specification, ByVal objConn As IDbConnection)
    MyBase.New(objSpec, objConn)
  End Sub

#End Region

#Region " Methods "

  ''' <summary>Get the keyword links by the parent Keyword guid.</summary>
  Public Function GetByParentKeywordID(ByVal ParentKeywordID As Guid) As KeywordLinkInfo()
    ' Matches come back in the order the reader yields them. No ORDER BY is used, so SortOrder is
    ' carried only as a column value and is not applied.
    Dim lstKeywordLinkInfo As New List(Of KeywordLinkInfo)
    ' ParentKeywordID is compared with the bound Guid parameter, so the GUID's stored form is left
    ' to the parameter factory rather than to text in the query.
    Dim strSQL As String = "SELECT ""ParentKeywordID"", ""ChildEntityID"", ""Excluded"", ""LinkTitle"", ""SortOrder"" FROM ""LinkKeywordToEntity"" WHERE ""ParentKeywordID"" = @id1"

    Try
      Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
        objCmd.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id1", ParentKeywordID))

        Using objRdr As IDataReader = objCmd.ExecuteReader
        While objRdr.Read
          Dim objKeywordLinkInfo As KeywordLinkInfo = m_bizObjMapperFactory.MapKeywordLinkInfo(objRdr)
          objKeywordLinkInfo.ParentSpec = m_objSpec
          objKeywordLinkInfo.IsPersisted = True

          lstKeywordLinkInfo.Add(objKeywordLinkInfo)
        End While
        End Using
      End Using

    Catch objException As SQLiteException
      ' Locked and Busy get fixed text, and every other SQLite code falls to Else, which adds the
      ' exception message to the stack trace. Non-SQLite exceptions reach the next Catch because
      ' the Catch clauses are tried in order.
      If objException.ResultCode = SQLiteErrorCode.Locked Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentKeywordID() - Database is locked" + Environment.NewLine + "{0}", objException.StackTrace))
      ElseIf objException.ResultCode = SQLiteErrorCode.Busy Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentKeywordID() - Database is busy" + Environment.NewLine + "{0}", objException.StackTrace))
      Else
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentKeywordID() - {0}" + Environment.NewLine + "{1}", objException.Message, objException.StackTrace))
      End If

    Catch objException As Exception
      QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentKeywordID() - Exception thrown" + Environment.NewLine + "{0}", objException.StackTrace))
    End Try

    Return lstKeywordLinkInfo.ToArray
  End Function

  ''' <summary>Get the keyword links by multiple parent Keywords' guids.</summary>
  Public Function GetByParentKeywordIDs(ByVal parentKeywordIDs() As Guid) As KeywordLinkInfo()
    ' The GUID list is built before the Try, so a Nothing array or a failure inside
    ' ConvertGuidToSqlLiteBlob propagates to the caller instead of being logged.
    Dim lstKeywordLinkInfo As New List(Of KeywordLinkInfo)
    Dim idListBuilder As New System.Text.StringBuilder
    For Each keywordGuid As Guid In parentKeywordIDs
      ' Each converted GUID is followed by a comma and a space, so the builder always ends with
      ' one separator that the next step removes.
      Dim id As String = ConvertGuidToSqlLiteBlob(keywordGuid) + ", "
      idListBuilder.Append(id)
    Next
    ' Trim drops the trailing space and TrimEnd drops the trailing comma. For two GUIDs converted
    ' to X and Y, the builder holds "X, Y, ", which becomes "X, Y". An empty array leaves the list
    ' empty, and the query reads IN ().
    Dim idList As String = idListBuilder.ToString().Trim().TrimEnd(","c)
    ' The converted values go into the SQL text itself, so they must already be valid SQL literals
    ' as ConvertGuidToSqlLiteBlob produces them; no parameters are added to this command.
    Dim strSQL As String = String.Format("SELECT ""ParentKeywordID"", ""ChildEntityID"", ""Excluded"", ""LinkTitle"", ""SortOrder"" FROM ""LinkKeywordToEntity"" WHERE ""ParentKeywordID"" IN ({0})", idList)

    Try
      Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)

        Using objRdr As IDataReader = objCmd.ExecuteReader
        While objRdr.Read
          Dim objKeywordLinkInfo As KeywordLinkInfo = m_bizObjMapperFactory.MapKeywordLinkInfo(objRdr)
          objKeywordLinkInfo.ParentSpec = m_objSpec
          objKeywordLinkInfo.IsPersisted = True

          lstKeywordLinkInfo.Add(objKeywordLinkInfo)
        End While
        End Using
      End Using

    Catch objException As SQLiteException
      If objException.ResultCode = SQLiteErrorCode.Locked Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentsKeywordIDs() - Database is locked" + Environment.NewLine + "{0}", objException.StackTrace))
      ElseIf objException.ResultCode = SQLiteErrorCode.Busy Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentsKeywordIDs() - Database is busy" + Environment.NewLine + "{0}", objException.StackTrace))
      Else
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentsKeywordIDs() - {0}" + Environment.NewLine + "{1}", objException.Message, objException.StackTrace))
      End If

    Catch objException As Exception
      QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByParentsKeywordIDs() - Exception thrown" + Environment.NewLine + "{0}", objException.StackTrace))
    End Try

    Return lstKeywordLinkInfo.ToArray
  End Function

  ''' <summary>Get the keyword links by the child Entity guid.</summary>
  Public Function GetByChildEntityID(ByVal entityID As Guid) As KeywordLinkInfo()
    ' Mirrors GetByParentKeywordID but filters on ChildEntityID, returning every keyword link that
    ' points at the given entity.
    Dim lstKeywordLinkInfo As New List(Of KeywordLinkInfo)
    Dim strSQL As String = "SELECT ""ParentKeywordID"", ""ChildEntityID"", ""Excluded"", ""LinkTitle"", ""SortOrder"" FROM ""LinkKeywordToEntity"" WHERE ""ChildEntityID"" = @id1"

    Try
      Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
        objCmd.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id1", entityID))

        Using objRdr As IDataReader = objCmd.ExecuteReader
        While objRdr.Read
          Dim objKeywordLinkInfo As KeywordLinkInfo = m_bizObjMapperFactory.MapKeywordLinkInfo(objRdr)
          objKeywordLinkInfo.ParentSpec = m_objSpec
          objKeywordLinkInfo.IsPersisted = True

          lstKeywordLinkInfo.Add(objKeywordLinkInfo)
        End While
        End Using
      End Using

    Catch objException As SQLiteException
      If objException.ResultCode = SQLiteErrorCode.Locked Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByChildEntityID() - Database is locked" + Environment.NewLine + "{0}", objException.StackTrace))
      ElseIf objException.ResultCode = SQLiteErrorCode.Busy Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByChildEntityID() - Database is busy" + Environment.NewLine + "{0}", objException.StackTrace))
      Else
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByChildEntityID() - {0}" + Environment.NewLine + "{1}", objException.Message, objException.StackTrace))
      End If

    Catch objException As Exception
      QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByChildEntityID() - Exception thrown" + Environment.NewLine + "{0}", objException.StackTrace))
    End Try

    Return lstKeywordLinkInfo.ToArray
  End Function

  ''' <summary>Get the keyword links by the child Entity guids.</summary>
  Public Function GetByEntityIds(entityGuids As List(Of Guid)) As KeywordLinkInfo()
    Dim lstKeywordLinkInfo As New List(Of KeywordLinkInfo)

    Try
      ' The IN list is built the same way as in GetByParentKeywordIDs, but inside the Try. A
      ' Nothing list or a conversion error is therefore logged, and an empty array is returned
      ' instead of the error propagating.
      Dim idListBuilder As New System.Text.StringBuilder
      For Each entityGuid As Guid In entityGuids
        Dim id As String = ConvertGuidToSqlLiteBlob(entityGuid) + ", "
        idListBuilder.Append(id)
      Next
      Dim idList As String = idListBuilder.ToString().Trim().TrimEnd(","c)
      ' Duplicate GUIDs in entityGuids only repeat a value inside the IN list; they do not
      ' duplicate result rows.
      Dim strSQL As String = String.Format("SELECT ""ParentKeywordID"", ""ChildEntityID"", ""Excluded"", ""LinkTitle"", ""SortOrder"" FROM ""LinkKeywordToEntity"" WHERE ""ChildEntityID"" IN ({0})", idList)
      Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)

        Using objRdr As IDataReader = objCmd.ExecuteReader
          While objRdr.Read
            Dim objKeywordLinkInfo As KeywordLinkInfo = m_bizObjMapperFactory.MapKeywordLinkInfo(objRdr)
            objKeywordLinkInfo.ParentSpec = m_objSpec
            objKeywordLinkInfo.IsPersisted = True

            lstKeywordLinkInfo.Add(objKeywordLinkInfo)
          End While
        End Using
      End Using

    Catch objException As SQLiteException
      If objException.ResultCode = SQLiteErrorCode.Locked Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByEntityIds() - Database is locked" + Environment.NewLine + "{0}", objException.StackTrace))
      ElseIf objException.ResultCode = SQLiteErrorCode.Busy Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByEntityIds() - Database is busy" + Environment.NewLine + "{0}", objException.StackTrace))
      Else
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByEntityIds() - {0}" + Environment.NewLine + "{1}", objException.Message, objException.StackTrace))
      End If

    Catch objException As Exception
      QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("KeywordLinkInfoRepository.GetByEntityIds() - Exception thrown" + Environment.NewLine + "{0}", objException.StackTrace))
    End Try

    ' The collected links are copied into a new array, which is empty when nothing matched or when
    ' the query failed before the first row.
    Return lstKeywordLinkInfo.ToArray
  End Function


#End Region

End Class
