' Reads all drawing-and-document records for a specification and can narrow them with a
' caller-supplied filter. GetAll takes its SQL from the inherited query factory and executes it on
' the repository's connection. It maps each row with the inherited mapper and attaches the result
' to the owning specification. Database problems are written to the log as warnings, and the
' caller still receives a list.
Imports System.Data
Imports DorvaBex.Factories
Imports QUAVOVEXLogging

Public Class DrawingAndDocumentRepository
    Inherits BaseRepository(Of DorvaBex.DrawingAndDocument)


    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

    ''' <summary>
    ''' The predicate is optional, and filtering happens in memory after all rows are loaded; for
    ''' example, five rows with two matches return a fresh list of two.
    ''' </summary>
    Public Function GetAll(Optional predicate As Func(Of DrawingAndDocument, Boolean) = Nothing) As List(Of DrawingAndDocument)
        Dim listTemp As New List(Of DrawingAndDocument)
        Try
            Dim objQry As QueryObject = m_objQueryFactory.GetSqlFor_SelectAll()
            Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, objQry.SqlStatement, m_objConnection)
                Using objReader As IDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    Dim t As DrawingAndDocument = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), DrawingAndDocument)
                    t.ParentSpec = m_objSpec
                    t.IsPersisted = True
                    listTemp.Add(t)
                End While

                ' An empty table skips filtering, because the empty list returned below already is
                ' the right answer.
                If listTemp.Count > 0 Then
                    If predicate IsNot Nothing Then
                        Return listTemp.Where(predicate).ToList
                    End If
                End If
                End Using
            End Using
        Catch oEx As SQLite.SQLiteException
            If oEx.ResultCode = SQLite.SQLiteErrorCode.Locked Then 'database is locked
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentRepository.GetAll() - Database is locked{0}{1}", Environment.NewLine, oEx.StackTrace))
            ElseIf oEx.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentRepository.GetAll() - Database is busy{0}{1}", Environment.NewLine, oEx.StackTrace))
            Else
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentRepository.GetAll() - {0}{1}{2}", oEx.Message, Environment.NewLine, oEx.StackTrace))
            End If
        Catch ex As Exception
            ' Non-SQLite failures, such as one raised while mapping a row, are logged with the
            ' stack trace only.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentRepository.GetAll() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try
        Return listTemp
    End Function

End Class
