' Reads rows of the ExternalDocument table into ExternalDocument objects, either those matching
' one referenceID or the whole table. Both methods build a command through ConnectionFactory from
' the inherited spec URL and connection. The inherited mapper turns each reader row into an
' object, which is then stamped with the spec and marked persisted. Failures are caught rather
' than rethrown, so callers get back a collection that is empty or holds the rows read before the
' error.
Imports System.Data.SQLite
Imports System.Diagnostics.CodeAnalysis
Imports DorvaBex.Factories
Public Class ExternalDocumentRepository
  Inherits BaseRepository(Of ExternalDocument)

#Region " Fields "

#End Region

#Region " Constructors "

  ''' <summary>
  ''' Everything is delegated to the base repository; the methods below work through its m_objSpec,
  ''' m_objConnection and m_bizObjMapperFactory fields.
  ''' </summary>
  Public Sub New(ByVal objSpec As Specification, ByVal objConn As IDbConnection)
    MyBase.New(objSpec, objConn)
  End Sub

#End Region

#Region " Methods "

  Public Function GetByReferenceID(ByVal id As String) As ExternalDocument()
    Dim lstExternalDocument As New List(Of ExternalDocument)

    ' The column list is the same as in GetAllExternalDocuments, so both methods hand the same row
    ' shape to MapExternalDocument.
    Dim strSQL As String = "SELECT ""externalDocumentId"", ""referenceID"", ""linkId"", ""visibleText"", ""sourceDB"", ""tpe"", ""tpe2"", ""groupKey"", ""subGroupKey"", ""workSectionKey"", ""clauseKey"", ""location"" FROM ""ExternalDocument"" WHERE ""referenceID"" = @id"

    Try
      Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
        objCmd.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

        Using objRdr As IDataReader = objCmd.ExecuteReader
        While objRdr.Read
          ' Each row becomes a new object. ParentSpec and IsPersisted are set after mapping, which
          ' ties the object to this repository's spec and marks it as already stored.
          Dim objExternalDocument As ExternalDocument = m_bizObjMapperFactory.MapExternalDocument(objRdr)
          objExternalDocument.ParentSpec = m_objSpec
          objExternalDocument.IsPersisted = True

          lstExternalDocument.Add(objExternalDocument)
        End While
        End Using
      End Using

    Catch objException As SQLiteException
      ' Locked and Busy result codes get their own log text; other SQLite codes leave this Catch
      ' without a log entry. In every case the list built so far is still returned.
      If objException.ResultCode = SQLiteErrorCode.Locked Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ExternalDocumentRepository.GetByReferenceID() - Database is locked" + Environment.NewLine + "{0}", objException.StackTrace))
      ElseIf objException.ResultCode = SQLiteErrorCode.Busy Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ExternalDocumentRepository.GetByReferenceID() - Database is busy" + Environment.NewLine + "{0}", objException.StackTrace))
      End If

    Catch objException As Exception
      QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ExternalDocumentRepository.GetByReferenceID() - Exception thrown" + Environment.NewLine + "{0}", objException.StackTrace))
    End Try

    Return lstExternalDocument.ToArray
  End Function

  ''' <summary>
  ''' Loads the whole table with no filter and returns the List itself rather than an array, unlike
  ''' GetByReferenceID.
  ''' </summary>
  Public Function GetAllExternalDocuments() As List(Of ExternalDocument)
    Dim lstExternalDocument As New List(Of ExternalDocument)

    Try
      Dim strSQL As String = "SELECT ""externalDocumentId"", ""referenceID"", ""linkId"", ""visibleText"", ""sourceDB"", ""tpe"", ""tpe2"", ""groupKey"", ""subGroupKey"", ""workSectionKey"", ""clauseKey"", ""location"" FROM ""ExternalDocument"""
      Using dbcommand As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
        Using reader As IDataReader = dbcommand.ExecuteReader
        While reader.Read
          Dim objExternalDocument As ExternalDocument = m_bizObjMapperFactory.MapExternalDocument(reader)
          objExternalDocument.ParentSpec = m_objSpec
          objExternalDocument.IsPersisted = True

          lstExternalDocument.Add(objExternalDocument)
        End While
        End Using
      End Using

    Catch objException As SQLiteException
      If objException.ResultCode = SQLiteErrorCode.Locked Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ExternalDocumentRepository.GetAllExternalDocuments() - Database is locked" + Environment.NewLine + "{0}", objException.StackTrace))
      ElseIf objException.ResultCode = SQLiteErrorCode.Busy Then
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ExternalDocumentRepository.GetAllExternalDocuments() - Database is busy" + Environment.NewLine + "{0}", objException.StackTrace))
      End If

    Catch objException As Exception
      QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ExternalDocumentRepository.GetAllExternalDocuments() - Exception thrown" + Environment.NewLine + "{0}", objException.StackTrace))
    End Try

    Return lstExternalDocument
  End Function


#End Region

End Class
