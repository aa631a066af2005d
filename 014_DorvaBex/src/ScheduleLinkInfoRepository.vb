' Reads the schedule links recorded for one entity. GetByEntityID selects every row whose EntityID
' matches and maps each with MapScheduleLinkInfo. Each link is tied to this specification and
' marked persisted before being collected. The list is returned as an array, so callers always get
' an array, possibly empty, never Nothing.
Imports System.Collections.Generic
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging

''' <summary>Repository for LinkScheduleToEntity</summary>
Public Class ScheduleLinkInfoRepository
    Inherits BaseRepository(Of ScheduleLinkInfo)

#Region "Constructor"

    Public Sub New(objSpec As Specification, objConn As System.Data.IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

#End Region

#Region "Public Methods"

    Public Function GetByEntityID(id As System.Guid) As ScheduleLinkInfo()
        ' Rows are gathered here; if an error occurs partway through reading, the links already
        ' added are still returned.
        Dim objReturn As New List(Of ScheduleLinkInfo)
        Dim sqlForSelect As String = "SELECT ""EntityID"", ""ScheduleID"", ""Excluded"" FROM ""LinkEntityToSchedule"" WHERE ""EntityID"" = @id"

        Try

            Using objCommand As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlForSelect, m_objConnection)
                objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

                Using reader As IDataReader = objCommand.ExecuteReader()
                ' Every matching row becomes one link, so an entity with three schedule rows
                ' yields an array of three.
                While reader.Read()
                    Dim objItem As ScheduleLinkInfo = m_bizObjMapperFactory.MapScheduleLinkInfo(reader)
                    objItem.ParentSpec = m_objSpec
                    objItem.IsPersisted = True
                    objReturn.Add(objItem)
                End While

                End Using
            End Using

        Catch ex As System.Data.SQLite.SQLiteException
            ' Locked and busy errors are logged by name; other SQLite errors leave the partial or
            ' empty result with no log entry.
            If ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "ScheduleLinkInfoRepository.GetByEntityID() - Database is locked" + Environment.NewLine + ex.StackTrace)
            ElseIf ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "ScheduleLinkInfoRepository.GetByEntityID() - Database is busy" + Environment.NewLine + ex.StackTrace)
            End If

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "ScheduleLinkInfoRepository.GetByEntityID() - Exception thrown" + Environment.NewLine + ex.StackTrace)
        End Try

        ' An entity with no links, or a failed query, gives a zero-length array.
        Return objReturn.ToArray
    End Function

#End Region

End Class
