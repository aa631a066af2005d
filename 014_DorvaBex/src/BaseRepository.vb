Imports System.Data.SQLite
Imports QUAVOVEXLogging

''' <summary>
''' Generic repository whose query and mapper factories are chosen by T. Failures are written to
''' the log instead of being raised, so callers get Nothing, an empty list or no change.
''' </summary>
Public Class BaseRepository(Of T As Class)

    Implements IRepository(Of T)
    Implements IDisposable

    Protected m_bizObjMapperFactory As IBusinessObjectMapperFactory
    Protected m_objSpec As Specification
    Protected m_objConnection As IDbConnection
    Protected m_objQueryFactory As IQueryFactory

    'To detect redundant calls
    Private disposedValue As Boolean

    Public Sub New(objSpec As Specification, objConnection As IDbConnection)
        m_objSpec = objSpec
        m_objConnection = objConnection
        ' Both factories are resolved from T, so every derived repository only needs to fix T.
        m_objQueryFactory = Factories.QueryFactory.GetInstance(GetType(T))
        m_bizObjMapperFactory = Factories.BusinessObjectMapperFactory.GetInstance(GetType(T))
    End Sub

    Public Function [Get](item As T) As T Implements IRepository(Of T).Get
        Dim retObj As T = Nothing

        Try
            ' TryCast yields Nothing when T is not a QUAVOVEXSpecObject, and that Nothing is
            ' passed on to the query factory.
            Dim objSpecObject As QUAVOVEXSpecObject = TryCast(item, QUAVOVEXSpecObject)

            'The pass in type (T) determines what Query factory and BO mapper factory are returned by their
            'respective GetInstance() method
            SetFactoriesType()

            Dim query = m_objQueryFactory.GetSqlFor_SelectById(objSpecObject)
            Using objCmd As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, query.SqlStatement, m_objConnection)

                'Add in our parameters 
                For Each parameter In query.FieldParameters
                    objCmd.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, parameter.Key, parameter.Value))
                Next
                Using objReader As IDataReader = objCmd.ExecuteReader()

                ' Only the first row is mapped. Any further rows are ignored.
                If objReader.Read() Then
                    ' If the mapper returns an object of another type, TryCast leaves retObj
                    ' as Nothing.
                    retObj = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), T)
                End If

                End Using
            End Using

        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Get() - Database is locked{0}{1}", Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Get() - Database is busy{0}{1}", Environment.NewLine, ex.StackTrace))
            Else
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Get() - {0}{1}{2}", ex.Message, Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Get() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        Return retObj
    End Function

    Public Overridable Function GetAll(Optional predicate As Func(Of T, Boolean) = Nothing) As List(Of T) Implements IRepository(Of T).GetAll
        Dim retList As New List(Of T)

        Try

            'The pass in type (T) determines what Query factory and BO mapper factory are returned by their
            'respective GetInstance() method
            SetFactoriesType()

            Dim query = m_objQueryFactory.GetSqlFor_SelectAll()
            Using objCmd As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, query.SqlStatement, m_objConnection)

                Using objReader = objCmd.ExecuteReader()

                While objReader.Read()
                    ' A mapped object that is not a T is added as Nothing.
                    Dim objSpec As T = TryCast(m_bizObjMapperFactory.MapBusinessObject(objReader), T)
                    retList.Add(objSpec)
                End While

                ' The predicate is only applied when rows were read. A Nothing predicate falls
                ' through to the final Return with the unfiltered list.
                If retList.Count > 0 Then
                    If predicate IsNot Nothing Then
                        Return retList.Where(predicate).ToList()
                    End If
                Else
                    Return retList
                End If

                End Using
            End Using
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.GetAll() - Database is locked{0}{1}", Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.GetAll() - Database is busy{0}{1}", Environment.NewLine, ex.StackTrace))
            Else
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.GetAll() - {0}{1}{2}", ex.Message, Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.GetAll() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        ' After a failure this returns whatever rows were read before it, which may be none.
        Return retList
    End Function

    ''' <summary>
    ''' When existingCmd is given, trans is not used here. The command runs under whatever
    ''' transaction it already carries.
    ''' </summary>
    Public Sub Add(item As T, trans As IDbTransaction, Optional existingCmd As IDbCommand = Nothing) Implements IRepository(Of T).Add

        Try

            Dim objSpecObject As QUAVOVEXSpecObject = TryCast(item, QUAVOVEXSpecObject)

            'The pass in type (T) determines what Query factory and BO mapper factory are returned by their
            'respective GetInstance() method
            SetFactoriesType()

            Dim query = m_objQueryFactory.GetSqlFor_Insert(objSpecObject)

            'NOTE: throughout the life of the session certain Repositories will have members that are long lived and properly disposed of once
            'the session is ended.  Those members should then be passed down to the occurring function for reusablility purposes as the default use
            'is to create a new connection and ExecuteWithNewCommand
            If existingCmd IsNot Nothing Then
                ExecuteWithExistingCmd(existingCmd, query)
            Else
                ExecuteWithNewCmd(trans, query)
            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Add() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

    End Sub

    Public Sub Update(item As T, trans As IDbTransaction, Optional cmd As IDbCommand = Nothing) Implements IRepository(Of T).Update
        Try

            ' If item is not a QUAVOVEXSpecObject, reading Changes below throws, and the
            ' exception is logged.
            Dim objSpecObject As QUAVOVEXSpecObject = TryCast(item, QUAVOVEXSpecObject)

            'The pass in type (T) determines what Query factory and BO mapper factory are returned by their
            'respective GetInstance() method
            SetFactoriesType()

            'If we have an object whose Changes is 0 then the object has not been updated
            If objSpecObject.Changes.Count > 0 Then

                ' Only reached with at least one change. An empty Changes would produce an
                ' empty SET list.
                Dim query = m_objQueryFactory.GetSqlFor_Update(objSpecObject)

                'NOTE: throughout the life of the session certain Repositories will have members that are long lived and properly disposed of once
                'the session is ended.  Those members should then be passed down to the occurring function for reusablility purposes as the default use
                'is to create a new connection and ExecuteWithNewCommand
                If cmd IsNot Nothing Then
                    ExecuteWithExistingCmd(cmd, query)
                Else
                    ExecuteWithNewCmd(trans, query)
                End If

            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Update() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try
    End Sub

    Public Sub Delete(item As T, trans As IDbTransaction, Optional cmd As IDbCommand = Nothing) Implements IRepository(Of T).Delete
        Try

            Dim objSpecObject As QUAVOVEXSpecObject = TryCast(item, QUAVOVEXSpecObject)

            'The pass in type (T) determines what Query factory and BO mapper factory are returned by their
            'respective GetInstance() method
            SetFactoriesType()

            Dim query = m_objQueryFactory.GetSqlFor_Delete(objSpecObject)

            'NOTE: throughout the life of the session certain Repositories will have members that are long lived and properly disposed of once
            'the session is ended.  Those members should then be passed down to the occurring function for reusablility purposes as the default use
            'is to create a new connection and ExecuteWithNewCommand
            If cmd IsNot Nothing Then
                ExecuteWithExistingCmd(cmd, query)
            Else
                ExecuteWithNewCmd(trans, query)
            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Delete() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try
    End Sub

#Region "Private Methods"

    ''' <summary>
    ''' Parameters are matched by name. Values for names already on the command are overwritten,
    ''' and parameters left from earlier statements stay attached. Exceptions other than
    ''' SQLiteException go up to the calling method, which logs them.
    ''' </summary>
    Private Sub ExecuteWithExistingCmd(existingCmd As IDbCommand, queryObject As QueryObject)
        Try
            existingCmd.CommandText = queryObject.SqlStatement

            For Each entry In queryObject.FieldParameters
                If existingCmd.Parameters.Contains(entry.Key) Then
                    existingCmd.Parameters(entry.Key).Value = entry.Value
                Else
                    existingCmd.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, entry.Key, entry.Value))
                End If
            Next

            existingCmd.ExecuteNonQuery()
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Delete() - Database is locked{0}{1}", Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Delete() - Database is busy{0}{1}", Environment.NewLine, ex.StackTrace))
            Else
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.ExecuteWithExistingCmd() - {0}{1}{2}", ex.Message, Environment.NewLine, ex.StackTrace))
            End If
        End Try
    End Sub

    Private Sub ExecuteWithNewCmd(trans As IDbTransaction, queryObject As QueryObject)
        Try
            ' The command is enlisted in trans and disposed after one execution.
            Using objCmd As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, queryObject.SqlStatement, m_objConnection, trans)
                For Each entry In queryObject.FieldParameters
                    objCmd.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, entry.Key, entry.Value))
                Next
                objCmd.ExecuteNonQuery()
            End Using
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Delete() - Database is locked{0}{1}", Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.Delete() - Database is busy{0}{1}", Environment.NewLine, ex.StackTrace))
            Else
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Warning, String.Format("BaseRepository.ExecuteWithNewCmd() - {0}{1}{2}", ex.Message, Environment.NewLine, ex.StackTrace))
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Resets FactoryType to T before each use, so any change made to the factories since
    ''' construction does not carry into this call.
    ''' </summary>
    Private Sub SetFactoriesType()
        m_objQueryFactory.FactoryType = GetType(T)
        m_bizObjMapperFactory.FactoryType = GetType(T)
    End Sub

    ''' <summary>
    ''' Builds an SQLite blob literal in the byte order of Guid.ToByteArray. For example, bytes
    ''' 01 02 become "01-02", which becomes X'0102'. A Guid gives 32 hex digits.
    ''' </summary>
    Protected Function ConvertGuidToSqlLiteBlob(guid As Guid) As String
        Try
            Dim arr() As Byte = guid.ToByteArray
            Dim strLiteral As String = System.BitConverter.ToString(arr)

            strLiteral = "X'" & strLiteral & "'"
            strLiteral = strLiteral.Replace("-", "")
            Return strLiteral
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("Error concerting GUID to bits in BaseRepository.ConvertGuidToSqlLiteBlob() | {0}", ex.Message))
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Quotes each value and doubles embedded quotes. For example, {"a", "b'c"} gives
    ''' 'a','b''c'. An empty array gives an empty string, and a Nothing element throws to the
    ''' caller.
    ''' </summary>
    Protected Function ConvertCollectionToSQLString(collection As String()) As String
        Dim strBuilder As New Text.StringBuilder
        Dim ret = String.Empty

        For Each [string] In collection
            strBuilder.Append("'")
            strBuilder.Append([string].ToString().Replace("'", "''"))
            strBuilder.Append("'")
            strBuilder.Append(",")
        Next

        Return strBuilder.ToString().Trim().TrimEnd(","c)
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only drops references. The connection is not closed or disposed here, so it stays
        ' the caller's to manage.
        If Not disposedValue Then
            If disposing Then

                ' dispose managed state (managed objects).
                m_objConnection = Nothing
                m_objQueryFactory = Nothing
                m_bizObjMapperFactory = Nothing
                m_objSpec = Nothing

            End If
        End If
        ' Later calls do nothing.
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
