' Loads every user guidance record in the database, with no filter. GetAllUserGuidance runs one
' select over the UserGuidance table and maps each row with MapUserGuidance. Each item is linked
' to this specification and flagged persisted. Failures are logged and absorbed, so the caller
' always gets a list, though it may be incomplete.
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging

Public Class UserGuidanceRepository
    Inherits BaseRepository(Of UserGuidance)

#Region "Constructor"
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

#Region "Public Methods"

    Public Function GetAllUserGuidance() As System.Collections.Generic.List(Of UserGuidance)
        ' Created before the query so that an empty table or an early failure still returns an
        ' empty list rather than Nothing.
        Dim objReturn As List(Of UserGuidance) = New List(Of UserGuidance)
        ' The selected columns must line up with what MapUserGuidance reads; a column added to the
        ' table is ignored unless it is listed here.
        Dim sqlForSelect As String = "SELECT ""UserGuidanceID"", ""EntityID"", ""KeywordID"", ""ClassificationItemID"", ""Type"", ""ExternalURL"", ""BodyXml"", ""Priority"", ""AddedBy"", ""DateAdded"", ""Title"", ""Private"", ""UpdatedBy"", ""DateUpdated"", ""Important"", ""AddedByDID"", ""UpdatedByDID"", ""Notation"" FROM ""UserGuidance"" "

        Try

            Using objCommand As System.Data.IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlForSelect, m_objConnection)

                Using objReader As System.Data.IDataReader = objCommand.ExecuteReader()
                ' Each row becomes one item; if reading fails partway, items added before the
                ' failure remain in the list.
                While objReader.Read()
                    Dim item As UserGuidance = m_bizObjMapperFactory.MapUserGuidance(objReader)
                    item.ParentSpec = m_objSpec
                    item.IsPersisted = True
                    objReturn.Add(item)
                End While
                End Using
            End Using

        Catch ex As System.Data.SQLite.SQLiteException
            ' SQLite errors other than locked or busy are caught without a log entry.
            If ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "UserGuidanceRepository.GetAllUserGuidance() - Database is locked" + Environment.NewLine + ex.StackTrace)
            ElseIf ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "UserGuidanceRepository.GetAllUserGuidance() - Database is busy" + Environment.NewLine + ex.StackTrace)
            End If

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "UserGuidanceRepository.GetAllUserGuidance() - Exception thrown" + Environment.NewLine + ex.StackTrace)
        End Try

        ' May hold only the rows read before an error, so its length does not prove the whole
        ' table was read.
        Return objReturn
    End Function

#End Region

End Class
