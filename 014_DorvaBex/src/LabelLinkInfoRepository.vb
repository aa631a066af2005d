Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging

Public Class LabelLinkInfoRepository
    Inherits BaseRepository(Of LabelLinkInfo)

#Region "Constructir"

    Public Sub New(specification As Specification, connection As System.Data.IDbConnection)
        MyBase.New(specification, connection)
    End Sub

#End Region

    ''' <summary>
    ''' Gets a list of the label links for a given keyword
    ''' </summary>
    ''' <param name="labelId">GUID for the keyword to look for</param>
    ''' <returns>A list of LabelLinkInfo objects for the given labelId</returns>
    Public Function GetForLabel(labelId As Guid) As List(Of LabelLinkInfo)
        Dim listOfLinks As New List(Of LabelLinkInfo)

        Try
            ' Create the query object for the select all
            Dim sqlforSelect As QueryObject = m_objQueryFactory.GetSqlFor_SelectAll()

            ' Add the WHERE clause for the labelId
            sqlforSelect.SqlStatement = String.Format("{0} WHERE ""LabelId"" = @LabelId", sqlforSelect.SqlStatement)

            ' Create the command object with the query statement
            Using objCommand As System.Data.IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlforSelect.SqlStatement, m_objConnection)

                ' Add the labelId parameter to the command object
                objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@LabelId", labelId))

                ' Run the SQL statement against the database
                Using objReader As System.Data.IDataReader = objCommand.ExecuteReader()
                ' Loop for each row in the database
                While objReader.Read()

                    ' Map the record to a LabelLinkInfo object
                    Dim linkInfo As LabelLinkInfo = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), LabelLinkInfo)

                    ' Add the LabelLinkInfo object to the return list
                    listOfLinks.Add(linkInfo)
                End While
                End Using
            End Using
        Catch ex As System.Data.SQLite.SQLiteException
            ' Only locked and busy get a log entry; any other SQLite error is caught without one.
            If ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "LabelLinkInfoRepository.GetForLabel() - Database is locked" + Environment.NewLine + ex.StackTrace)
            ElseIf ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "LabelLinkInfoRepository.GetForLabel() - Database is busy" + Environment.NewLine + ex.StackTrace)
            End If

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "LabelLinkInfoRepository.GetForLabel() - Exception thrown" + Environment.NewLine + ex.StackTrace)
        End Try

        ' Never throws: on failure the list is empty or holds the rows read before the error.
        Return listOfLinks

    End Function

End Class
