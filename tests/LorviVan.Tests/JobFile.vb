Imports System.Data.SQLite
Imports System.IO
Imports LorviVan.Domain
Imports LorviVan.Repositories

''' <summary>
''' A job file made from the shipped schema: 014's Specification.sql (embedded in DorvaBex.dll)
''' and then 015's LorviVan.sql, with one work section (classification item F10) holding one
''' system (Type 0) whose keyword links a clause below it.
''' </summary>
Public NotInheritable Class JobFile
    Implements IDisposable

    ''' <summary>
    ''' Fixed IDs let every test refer to the seeded rows without reading them back first.
    ''' </summary>
    Public Shared ReadOnly WorkSectionID As New Guid("00000000-0000-0000-0000-0000000000f1")
    Public Shared ReadOnly SystemID As New Guid("11111111-0000-0000-0000-000000000001")
    Public Shared ReadOnly ClauseID As New Guid("11111111-0000-0000-0000-000000000002")
    Public Shared ReadOnly SystemKeywordID As New Guid("22222222-0000-0000-0000-000000000001")

    Public ReadOnly Folder As String
    ''' <summary>
    ''' Url is the path of the database file. The repositories and ConnectionFactory are called with
    ''' it, and Dispose uses it to drop the cached connection.
    ''' </summary>
    Public ReadOnly Url As String

    Public Sub New(Optional ByVal strFolder As String = Nothing)
        ' The "N" format gives 32 hex digits without dashes. A fresh GUID per instance gives every
        ' test its own folder, so tests running in parallel never share a file.
        Folder = If(strFolder, Path.Combine(Path.GetTempPath(), "LorviVanTests", Guid.NewGuid().ToString("N")))
        Directory.CreateDirectory(Folder)
        Url = Path.Combine(Folder, "job.spex")
        ' CreateFile leaves an empty database for the scripts below to fill.
        SQLiteConnection.CreateFile(Url)
        Using conn As New SQLiteConnection("Data Source=" & Url)
            conn.Open()
            ' Resource names carry each assembly's root namespace. A wrong name makes
            ' GetManifestResourceStream return Nothing, and the StreamReader then throws
            ' ArgumentNullException.
            Execute(conn, ReadResource(GetType(DorvaBex.ValidateActionHelper), "DorvaBex.Specification.sql"))
            Execute(conn, ReadResource(GetType(ConnectionFactory), "LorviVan.LorviVan.sql"))
            ' Values the asserts depend on are literals in the SQL, while the IDs go in as @p
            ' parameters.
            Execute(conn, "INSERT INTO ClassificationItem (ClassificationItemID, Notation, Title, Type, Excluded) VALUES (@p0, 'F10', 'Brick walling', 1, 0)", WorkSectionID)
            Execute(conn, "INSERT INTO Entity (EntityID, PrimaryClassificationItemID, Title, Type, SortOrder, Excluded) VALUES (@p0, @p1, 'Wall system', 0, 1, 0)", SystemID, WorkSectionID)
            Execute(conn, "INSERT INTO Entity (EntityID, PrimaryClassificationItemID, Title, Type, SortOrder, Excluded) VALUES (@p0, @p1, 'Bricks', 2, 2, 0)", ClauseID, WorkSectionID)
            Execute(conn, "INSERT INTO Keyword (KeywordID, ParentEntityID, QUAVOVEXKeywordID, KeywordName, KeywordValue, SortOrder, KeywordType, Excluded) VALUES (@p0, @p1, 'F10_U_Tpe', 'Type', '<Txt>Facing</Txt>', 1, 1, 0)", SystemKeywordID, SystemID)
            Execute(conn, "INSERT INTO LinkKeywordToEntity (ParentKeywordID, ChildEntityID, Excluded, SortOrder) VALUES (@p0, @p1, 0, 1)", SystemKeywordID, ClauseID)
        End Using
    End Sub

    Private Shared Function ReadResource(ByVal objType As Type, ByVal strName As String) As String
        Using reader As New StreamReader(objType.Assembly.GetManifestResourceStream(strName))
            Return reader.ReadToEnd()
        End Using
    End Function

    Public Shared Sub Execute(ByVal conn As SQLiteConnection, ByVal sql As String, ParamArray values() As Object)
        Using cmd As New SQLiteCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Each call opens its own connection, so it sees only what the repositories have committed.
    ''' The raw object is returned, so count(*) arrives as a Long and text as a String.
    ''' </summary>
    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Using conn As New SQLiteConnection("Data Source=" & Url)
            conn.Open()
            Using cmd As New SQLiteCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Order matters here: the cached connection and the lock file are released and the pools
        ' cleared, so SQLite lets go of job.spex before the folder is deleted. An IOException from
        ' a file still held is swallowed, so cleanup never fails a test.
        ConnectionFactory.RemoveConnection(Url)
        ConnectionFactory.CloseLockFile()
        SQLiteConnection.ClearAllPools()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
