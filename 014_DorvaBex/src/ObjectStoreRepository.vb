' Loads a single stored object, including its content column, by its GUID. Get builds a
' parameterised select, reads at most one row and maps it with MapObjectStore. It then links the
' object to this specification and flags it persisted. Any database or mapping failure is
' absorbed, so callers must treat Nothing as both "not found" and "could not be read".
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging

Public Class ObjectStoreRepository
    Inherits BaseRepository(Of ObjectStore)

    Public Sub New(spec As Specification, conn As System.Data.IDbConnection)
        MyBase.New(spec, conn)
    End Sub

    ''' <summary>Queries the database for the object <paramref name="objectID" /></summary>
    ''' <param name="objectID">Identifer for the object in question</param>
    ''' <returns>The object in question - null if it not found.</returns>
    Public Overloads Function [Get](objectID As System.Guid) As ObjectStore
        ' Stays Nothing unless a row is both read and mapped, which is what callers receive on a
        ' miss or a failure.
        Dim objReturnObject As ObjectStore = Nothing

        ' The id is bound as a parameter rather than placed into the SQL text.
        Dim sqlForSelect As String = "SELECT ""ObjectID"", ""Reference"", ""Title"", ""OriginalFilename"", ""Content"" FROM ObjectStore WHERE ""ObjectID"" = @id"

        Try
            Using objCommand As System.Data.IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlForSelect, m_objConnection)
                objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", objectID))

                Using reader As System.Data.IDataReader = objCommand.ExecuteReader()
                ' Only the first row is read; if several rows share the ObjectID, the rest are
                ' ignored.
                If reader.Read() Then
                    objReturnObject = m_bizObjMapperFactory.MapObjectStore(reader)
                    objReturnObject.ParentSpec = m_objSpec
                    objReturnObject.IsPersisted = True
                End If
                End Using
            End Using

        Catch ex As System.Data.SQLite.SQLiteException
            ' Only the locked and busy result codes are logged; any other SQLite error returns
            ' Nothing with no log entry.
            If ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "KeywordLinkInfoRepository.GetByParentKeywordID() - Database is locked" + Environment.NewLine + ex.StackTrace)
            ElseIf ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "KeywordLinkInfoRepository.GetByParentKeywordID() - Database is busy" + Environment.NewLine + ex.StackTrace)
            End If

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "KeywordLinkInfoRepository.GetByParentKeywordID() - Exception thrown" + Environment.NewLine + ex.StackTrace)
        End Try

        ' Nothing here means either no row for objectID or an error that was caught above.
        Return objReturnObject
    End Function

End Class
