' Fetches a single schedule by its GUID. Get selects the schedule columns for that id and maps
' each row with MapSchedule. It attaches this specification to the result and marks it persisted.
' Errors are logged for locked, busy and general failures and then swallowed, leaving the caller
' with Nothing.
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging

''' <summary>Repository for CHARACTERISTIC schedule</summary>
Public Class ScheduleRepository
    Inherits BaseRepository(Of Schedule)

#Region "Constructor"
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

#Region "overrides"
    ''' <summary>Queries the database for the object <paramref name="id" /></summary>
    ''' <param name="id">Identifer for the object in question</param>
    ''' <returns>The object in question - null if it not found.</returns>
    Public Overloads Function [Get](id As System.Guid) As Schedule
        ' Remains Nothing when no row matches or when reading fails before any row is mapped.
        Dim objReturnScedule As Schedule = Nothing
        ' The column list must match what MapSchedule reads from the reader; adding or renaming a
        ' column here needs the mapper changed too.
        Dim sqlForSelect As String = "SELECT ""ScheduleID"", ""Title"", ""IsVertical"", ""ScheduleType"", ""ReferenceID"", ""CreatedUserID"", ""CreatedDate"", ""ModifiedByUserID"", ""ModifiedByDate"", ""Excluded"", ""CAWSNoation"" FROM ""Schedule"" WHERE ""ScheduleID"" = @id"

        Try

            Using objCommand As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlForSelect, m_objConnection)
                objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

                Using reader As IDataReader = objCommand.ExecuteReader()
                ' Unlike a single-row read, this loops, so if more than one row shares the
                ' ScheduleID the last one read replaces the earlier ones.
                While reader.Read()
                    Dim objItem As Schedule = m_bizObjMapperFactory.MapSchedule(reader)
                    objItem.ParentSpec = m_objSpec
                    objItem.IsPersisted = True
                    objReturnScedule = objItem
                End While

                End Using
            End Using

        Catch ex As System.Data.SQLite.SQLiteException
            ' SQLite errors other than locked or busy fall through silently and leave the result
            ' as it stood.
            If ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "ScheduleRepository.Get() - Database is locked" + Environment.NewLine + ex.StackTrace)
            ElseIf ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "ScheduleRepository.Get() - Database is busy" + Environment.NewLine + ex.StackTrace)
            End If

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "ScheduleRepository.Get() - Exception thrown" + Environment.NewLine + ex.StackTrace)
        End Try

        ' A schedule mapped before an exception is still returned, since the assignment happened
        ' inside the loop.
        Return objReturnScedule

    End Function
#End Region

End Class
