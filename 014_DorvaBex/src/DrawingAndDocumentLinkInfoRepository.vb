' Loads every drawing-and-document link record for one specification and can filter them in
' memory. GetAll runs the select-all statement from the inherited query factory over the shared
' connection. It turns each row into an object through the inherited mapper and ties that object
' to the repository's specification. Errors are logged as warnings instead of being thrown, so
' callers always get a list back.
Imports System.Data
Imports DorvaBex.Factories
Imports QUAVOVEXLogging

Public Class DrawingAndDocumentLinkInfoRepository
    Inherits BaseRepository(Of DorvaBex.DrawingAndDocumentLinkInfo)

    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

    ''' <summary>
    ''' A Nothing predicate returns every row. Otherwise Where runs only after the whole table has
    ''' been read, so three rows with one match give a new one-element list.
    ''' </summary>
    Public Function GetAll(Optional predicate As Func(Of DrawingAndDocumentLinkInfo, Boolean) = Nothing) As List(Of DrawingAndDocumentLinkInfo)
        Dim listTemp As New List(Of DrawingAndDocumentLinkInfo)
        Try
            Dim objQry As QueryObject = m_objQueryFactory.GetSqlFor_SelectAll()
            Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, objQry.SqlStatement, m_objConnection)
                Using objReader As IDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    Dim t As DrawingAndDocumentLinkInfo = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), DrawingAndDocumentLinkInfo)
                    ' Each loaded object is bound to this repository's specification and flagged
                    ' as persisted before it joins the list.
                    t.ParentSpec = m_objSpec
                    t.IsPersisted = True
                    listTemp.Add(t)
                End While

                If listTemp.Count > 0 Then
                    If predicate IsNot Nothing Then
                        Return listTemp.Where(predicate).ToList
                    End If
                End If
                End Using
            End Using
        Catch oEx As SQLite.SQLiteException
            If oEx.ResultCode = SQLite.SQLiteErrorCode.Locked Then 'database is locked
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentLinkInfoRepository.GetAll() - Database is locked{0}{1}", Environment.NewLine, oEx.StackTrace))
            ElseIf oEx.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentLinkInfoRepository.GetAll() - Database is busy{0}{1}", Environment.NewLine, oEx.StackTrace))
            Else
                Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentLinkInfoRepository.GetAll() - {0}{1}{2}", oEx.Message, Environment.NewLine, oEx.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Warning, String.Format("DrawingAndDocumentLinkInfoRepository.GetAll() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try
        ' Reached when no filter applied, the table was empty, or an exception was caught; in that
        ' last case only rows mapped before the failure are present.
        Return listTemp
    End Function
End Class
