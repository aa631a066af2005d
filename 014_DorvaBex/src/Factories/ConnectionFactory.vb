Imports System.Data
Imports System.Data.SqlClient
Imports QUAVOVEXSpecificationUtil
Imports QUAVOVEXLogging

Namespace Factories

    ''' <summary>
    ''' This class provides a singleton connection object which is used by the
    ''' DAOs acting in this library.  This allows easy integration with a
    ''' transaction processing method.
    ''' </summary>
    Public NotInheritable Class ConnectionFactory
        Implements IDisposable

        ' Singleton connection object local to all Repositories
        Protected Shared _connection As IDbConnection
        ' Flag for Dispose method
        Private disposedValue As Boolean


#Region "Properties & Methods"

        ''' <summary>
        ''' Represents the connection object to be used by Data Objects
        ''' </summary>
        Public Shared Property Connection() As IDbConnection
            Get
                ' Every repository reads this one shared value, and each call to GetIDBConnection
                ' replaces it, so repositories use whichever connection was created last.
                Return _connection
            End Get
            Set(value As IDbConnection)
                _connection = value
            End Set
        End Property


        ''' <summary>
        ''' Creates new database connection based on string passed as parameter
        ''' </summary>
        ''' <param name="strUrl">Connection string for database</param>
        ''' <returns>IDBConnection object</returns>
        Public Shared Function GetIDBConnection(strUrl As String) As IDbConnection

            ' ensure the spec file exists at the specified url
            CheckSpecFileExists.ForFilePath(strUrl)

            ' determine the correct implementation to instantiate
            Dim connstring = GetIDBConnectionString(strUrl)

            ' if our data string contains pipe, it's a SQL Server connection string
            If strUrl.Contains("|"c) Then
                ' A pipe in strUrl selects SQL Server here and in GetIDBCommand and
                ' GetIDBParameter, so callers must pass the same strUrl to all three. Otherwise a
                ' SqlCommand could be paired with a SQLite connection.
                Connection = New SqlConnection(connstring)
            Else
                ' otherwise, it's a local sqlite connection
                Connection = New System.Data.SQLite.SQLiteConnection(connstring)

            End If

            ' returns the IDBConnection
            Return Connection

        End Function


        ''' <summary>
        ''' Creates IDBCommand from Connection passed as parameter
        ''' </summary>
        ''' <param name="strUrl">Connection string for database</param>
        ''' <param name="cmdText">SQL text for command to be run against database</param>
        ''' <param name="conn">Database connection object</param>
        ''' <returns>IDBCommand object</returns>
        Public Shared Function GetIDBCommand(strUrl As String, cmdText As String,
                                             conn As IDbConnection) As IDbCommand
            Dim cmd As IDbCommand
            ' The provider is chosen from strUrl, not from conn, so strUrl and conn must refer to
            ' the same database kind.
            If strUrl.Contains("|"c) Then
                cmd = New SqlCommand(cmdText, conn)
            Else
                cmd = New System.Data.SQLite.SQLiteCommand(cmdText, conn)
            End If
            Return cmd
        End Function


        ''' <summary>
        ''' Creates IDBCommand from Connection and Transaction passed as parameter
        ''' </summary>
        ''' <param name="strUrl"></param>
        ''' <param name="cmdText"></param>
        ''' <param name="conn"></param>
        ''' <param name="transaction"></param>
        ''' <returns></returns>
        Public Shared Function GetIDBCommand(strUrl As String, cmdText As String, conn As IDbConnection,
                                             transaction As IDbTransaction) As IDbCommand
            Dim cmd As IDbCommand
            If strUrl.Contains("|"c) Then
                ' DirectCast throws InvalidCastException if the transaction belongs to the other
                ' provider. A transaction of Nothing passes through as Nothing.
                cmd = New SqlCommand(cmdText, conn, DirectCast(transaction, SqlTransaction))
            Else
                cmd = New System.Data.SQLite.SQLiteCommand(cmdText, conn, DirectCast(transaction, System.Data.SQLite.SQLiteTransaction))
            End If
            Return cmd
        End Function


        ''' <summary>
        ''' Creates IDBDataParameter from Connection passed as parameter
        ''' </summary>
        ''' <param name="strUrl">Connection string for database</param>
        ''' <param name="name">Parameter name</param>
        ''' <param name="value">Parameter value</param>
        ''' <returns>IDataParameter object</returns>
        Public Shared Function GetIDBParameter(strUrl As String, name As String,
                                               value As Object) As IDataParameter
            Dim prmIn As IDataParameter
            If strUrl.Contains("|"c) Then
                ' The name is passed as given, with no prefix added, so it must match the
                ' placeholder used in the command text.
                prmIn = New SqlParameter(name, value)
            Else
                prmIn = New System.Data.SQLite.SQLiteParameter(name, value)
            End If
            Return prmIn
        End Function


        ''' <summary>
        ''' Returns database connection string for the database connection
        ''' </summary>
        ''' <param name="strUrl">Connection string for database</param>
        ''' <returns>Connection string</returns>
        ''' <remarks>Holds password information for MSSql DB connection</remarks>
        Private Shared Function GetIDBConnectionString(strUrl As String) As String
            Dim ConnectionString As String
            If strUrl.Contains("|"c) Then
                ' The format is server|catalog|user|password. Fewer than four parts throws
                ' IndexOutOfRangeException, and extra parts are ignored, so a password containing
                ' a pipe is cut short. For example, "srv|Specs|usr|pwd" gives Data
                ' Source=srv;Initial Catalog="Specs";User ID=usr;Password=pwd.
                Dim strParts() As String = strUrl.Split("|"c)
                ConnectionString =
                    String.Format("Data Source={0};Initial Catalog=""{1}"";User ID={2};Password={3}",
                        strParts(0), strParts(1), strParts(2), strParts(3))
            Else
                ' A UNC path gets its leading backslashes doubled. For example,
                ' \\host\share\a.spec becomes \\\\host\share\a.spec in Data Source.
                If strUrl.StartsWith("\\") Then
                    strUrl = "\\" & strUrl

                End If
                ' FailIfMissing makes opening fail when the file is absent, instead of SQLite
                ' creating an empty database.
                ConnectionString =
                    String.Format("Data Source=""{0}"";FailIfMissing=True;Pooling=True;", strUrl)
            End If

            Return ConnectionString
        End Function

#End Region


        ''' <summary>
        ''' Implements IDisposable.Dispose
        ''' </summary>
        ''' <param name="disposing"></param>
        Protected Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Close and Dispose run only when the connection is open.
                    If Connection IsNot Nothing AndAlso Connection.State = ConnectionState.Open Then
                        Connection.Close()
                        Connection.Dispose()

                    End If
                    ' Connection is Shared, so disposing any instance clears the connection seen
                    ' by every repository.
                    Connection = Nothing

                End If

            End If
            ' Once this is set, later calls to Dispose do nothing.
            Me.disposedValue = True
        End Sub


        ''' <summary>
        ''' Implements IDisposable.Dispose
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  
            ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            System.GC.SuppressFinalize(Me)

        End Sub

    End Class
End Namespace
