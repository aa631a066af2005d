' Adds source documents while refusing a second stored document for the same entity key. Add
' builds the insert from the query factory, then loads every source document for the specification
' and checks for a persisted one with a matching EntityKey. Only when none exists does it run the
' insert inside the caller's transaction. Unlike the read methods in the other repositories,
' failures here are rethrown after logging.
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging

''' <summary>Repository for Source Document</summary>
Public Class SourceDocumentRepository
    Inherits BaseRepository(Of SourceDocument)

#Region "Constructor"
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

#Region "Overridden"
    Public Overloads Sub Add(item As SourceDocument, trans As System.Data.IDbTransaction)
        Try
            ' The insert query and its parameters are built before the duplicate check, even when
            ' the check ends up skipping the insert.
            Dim sqlObj As QueryObject = m_objQueryFactory.GetSqlFor_Insert(item)

            ' Loads the full document list on every call, so the cost of Add grows with the number
            ' of documents in the specification.
            Dim docs As List(Of SourceDocument) = DorvaBex.SourceDocument.GetSourceDocuments(m_objSpec)

            ' Skip documents that are already stored for the same entity.
            Dim hasIt As Boolean = docs.Where(Function(sd) sd.EntityKey = item.EntityKey And sd.IsPersisted = True).Any

            If Not hasIt Then
                ' The command is created with trans, so the insert commits or rolls back with the
                ' caller's other work.
                Using objCommand As System.Data.IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, sqlObj.SqlStatement, m_objConnection, trans)
                    ' Every field parameter from the query object is bound by name, so the
                    ' parameter names must match the placeholders in SqlStatement.
                    For Each parameter As KeyValuePair(Of String, Object) In sqlObj.FieldParameters
                        objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, parameter.Key, parameter.Value))
                    Next
                    objCommand.ExecuteNonQuery()
                End Using
            End If
        Catch ex As System.Data.SQLite.SQLiteException
            ' Failures are logged and rethrown, so the caller sees the error and does not commit
            ' its transaction.
            If ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "SourceDocumentRepository.Add() - Database is locked" + Environment.NewLine + ex.StackTrace)
            ElseIf ex.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Error, "SourceDocumentRepository.Add() - Database is busy" + Environment.NewLine + ex.StackTrace)
            End If
            Throw

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Error, "SourceDocumentRepository.Add() - Exception thrown" + Environment.NewLine + ex.StackTrace)
            Throw
        End Try
    End Sub
#End Region

End Class
