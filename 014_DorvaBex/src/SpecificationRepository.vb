' Reads single text values from the Document table for a given row ID. Both public methods follow
' the same steps: bind the id, read at most one row, and turn a database null into an empty
' string. Errors are logged and swallowed, so an empty result can mean no row, a null column or a
' failed query. Callers needing to tell these apart cannot do so from the return value alone.
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging

Public Class SpecificationRepository
    Inherits BaseRepository(Of Specification)

#Region "Constructor"

    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

#End Region

#Region "public methods"
    ''' <summary>
    ''' Returns the version number stored in the specification document history table
    ''' </summary>
    Public Function GetDocumentVersionByID(id As Integer) As String
        ' Starts empty so that a missing row, a null value or a caught error all produce an empty
        ' string.
        Dim versionStr As String = String.Empty

        Try
            ' The column name here must match the one indexed in the read below.
            Dim sqlForSelect As String = "SELECT ""DatabaseVersion"" FROM ""Document"" WHERE ""ID"" = @id"
            Using objCommand As System.Data.IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlForSelect, m_objConnection)

                objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

                Using objReader As System.Data.IDataReader = objCommand.ExecuteReader()
                ' Only the first row is used; for example, an id with no row skips this block and
                ' returns an empty string.
                If objReader.Read() Then
                    ' A null DatabaseVersion gives an empty string; any other value is converted
                    ' to String when assigned to versionStr.
                    versionStr = If(IsDBNull(objReader("DatabaseVersion")), String.Empty, objReader("DatabaseVersion"))
                End If
                End Using
            End Using

        Catch sqliteEx As System.Data.SQLite.SQLiteException
            ' Only locked and busy SQLite errors are logged; any other SQLite error returns the
            ' empty string with no log entry.
            If sqliteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "SpecificationRepository.GetDocumentVersionByID() - Database is locked" + Environment.NewLine + sqliteEx.StackTrace)
            ElseIf sqliteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "SpecificationRepository.GetDocumentVersionByID() - Database is busy" + Environment.NewLine + sqliteEx.StackTrace)
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "SpecificationRepository.GetDocumentVersionByID() - Exception thrown" + Environment.NewLine + ex.StackTrace)
        End Try

        ' Empty when the id has no row, the value is null, or the query failed.
        Return versionStr
    End Function

    ''' <summary>Fetches the latest contract info from the specification document.</summary>
    Public Function GetContractInfoByID(id As Integer) As String
        ' Defaults to empty for the same three cases as the version lookup: no row, a null value,
        ' or a caught error.
        Dim contractStr As String = String.Empty

        Try
            Dim sqlForSelect As String = "SELECT ""ContractInfo"" FROM ""Document"" WHERE ""ID"" = @id"
            Using objCommand As System.Data.IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlForSelect, m_objConnection)

                objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

                Using objReader As System.Data.IDataReader = objCommand.ExecuteReader()
                If objReader.Read() Then
                    ' A null ContractInfo becomes an empty string; otherwise the column value is
                    ' converted to String on assignment.
                    contractStr = If(IsDBNull(objReader("ContractInfo")), String.Empty, objReader("ContractInfo"))
                End If
                End Using
            End Using

        Catch sqliteEx As System.Data.SQLite.SQLiteException
            If sqliteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "SpecificationRepository.GetContractInfoByID() - Database is locked" + Environment.NewLine + sqliteEx.StackTrace)
            ElseIf sqliteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "SpecificationRepository.GetContractInfoByID() - Database is busy" + Environment.NewLine + sqliteEx.StackTrace)
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "SpecificationRepository.GetContractInfoByID() - Exception thrown" + Environment.NewLine + ex.StackTrace)
        End Try

        ' Reads the first matching row only, so if several rows share this ID the others are
        ' ignored.
        Return contractStr

    End Function
#End Region

End Class
