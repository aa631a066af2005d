Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Data.SQLite
Imports System.IO
Imports DorvaBex

''' <summary>
''' A job file made from the shipped schema (Schema/Specification.sql, embedded in DorvaBex.dll),
''' holding one small Uniclass classification: group 24, subgroup 24_67, work section 24_67_09 and
''' clause 24_67_09_13, a system outline on the work section and a clause linked under it (by a
''' keyword link from the system's keyword), each with a keyword.
''' </summary>
Public NotInheritable Class TestJob
    Implements IDisposable

    ''' <summary>
    ''' The fixed IDs let tests refer to seeded rows without querying for them. Every TestJob seeds
    ''' the same IDs, each into its own file.
    ''' </summary>
    Public Shared ReadOnly GroupID As Guid = New Guid("00000000-0000-0000-0000-000000000024")
    Public Shared ReadOnly SubGroupID As Guid = New Guid("00000000-0000-0000-0000-000000002467")
    Public Shared ReadOnly WorkSectionID As Guid = New Guid("00000000-0000-0000-0000-000000246709")
    Public Shared ReadOnly ClauseItemID As Guid = New Guid("00000000-0000-0000-0000-024670913000")
    Public Shared ReadOnly SystemID As Guid = New Guid("11111111-0000-0000-0000-000000000001")
    Public Shared ReadOnly ClauseID As Guid = New Guid("11111111-0000-0000-0000-000000000002")
    Public Shared ReadOnly SystemKeywordID As Guid = New Guid("22222222-0000-0000-0000-000000000001")
    Public Shared ReadOnly ClauseKeywordID As Guid = New Guid("22222222-0000-0000-0000-000000000002")

    ''' <summary>
    ''' Folder is a new GUID-named directory under the temp path, so each job gets its own file, and
    ''' Dispose deletes the whole folder.
    ''' </summary>
    Public ReadOnly Folder As String
    Public ReadOnly FileName As String
    ''' <summary>
    ''' The capture is added to Trace.Listeners in the constructor and removed in Dispose, so it
    ''' collects only while this job exists.
    ''' </summary>
    Private ReadOnly m_log As New LogCapture()

    ''' <summary>
    ''' The error and warning entries the library logged while this job was open (it logs many
    ''' faults instead of throwing them).
    ''' </summary>
    Public ReadOnly Property LoggedProblems As List(Of String)
        Get
            Return m_log.Problems
        End Get
    End Property

    ''' <summary>
    ''' When databaseVersion is given, it overwrites DatabaseVersion in Document row 1 before
    ''' seeding. A test can then open a file that claims another version; Nothing keeps the schema's
    ''' value.
    ''' </summary>
    Public Sub New(Optional ByVal databaseVersion As String = Nothing)
        Folder = Path.Combine(Path.GetTempPath(), "DorvaBexTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        FileName = Path.Combine(Folder, "job.spex")
        ' CreateFile makes an empty database, then the whole schema runs as one script on the same
        ' connection, followed by the seed rows.
        SQLiteConnection.CreateFile(FileName)
        Using conn As New SQLiteConnection("Data Source=" & FileName)
            conn.Open()
            Execute(conn, ReadSchema())
            If databaseVersion IsNot Nothing Then Execute(conn, "UPDATE Document SET DatabaseVersion = @v WHERE ID = 1", "@v", databaseVersion)
            Seed(conn)
        End Using
        ' LoggedInUser is a shared value, so every job in the test run sets the same user.
        QUAVOVEXSpecMan.LoggedInUser = New User("tester@example.org", "tester", Nothing, 7)
        ' The listener is attached only after the file is built with raw SQLite, so it captures
        ' the library's logging from Open onward.
        Trace.Listeners.Add(m_log)
    End Sub

    ''' <summary>
    ''' The schema comes from the manifest resource "DorvaBex.Specification.sql" in the library's
    ''' assembly. If that name changes, GetManifestResourceStream returns Nothing and the
    ''' StreamReader constructor throws.
    ''' </summary>
    Public Shared Function ReadSchema() As String
        Using stream As Stream = GetType(QUAVOVEXSpecMan).Assembly.GetManifestResourceStream("DorvaBex.Specification.sql")
            Using reader As New StreamReader(stream)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' nameValues alternate name, value, name, value; an odd count makes the last nameValues(i + 1)
    ''' fail. A Nothing value is sent as DBNull.Value, which writes SQL NULL.
    ''' </summary>
    Public Shared Sub Execute(ByVal conn As SQLiteConnection, ByVal sql As String, ParamArray nameValues() As Object)
        Using cmd As New SQLiteCommand(sql, conn)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(nameValues(i)), If(nameValues(i + 1), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Each call opens its own connection to the file, so it works while a Specification is open
    ''' and sees what the library has committed. Unlike Execute, it passes values as given, with no
    ''' DBNull mapping. It returns the first column of the first row; for statements that return no
    ''' rows the result is of no use.
    ''' </summary>
    Public Function Scalar(ByVal sql As String, ParamArray nameValues() As Object) As Object
        Using conn As New SQLiteConnection("Data Source=" & FileName)
            conn.Open()
            Using cmd As New SQLiteCommand(sql, conn)
                For i As Integer = 0 To nameValues.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(nameValues(i)), nameValues(i + 1))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Parents are inserted before children: classification, then items from group down to clause
    ''' item, then entities, links and keywords. The classification ID is random because no test
    ''' refers to it.
    ''' </summary>
    Private Shared Sub Seed(ByVal conn As SQLiteConnection)
        Dim classificationID As Guid = Guid.NewGuid()
        Execute(conn, "INSERT INTO Classification (ClassificationID, ClassificationName) VALUES (@id, 'CAWS')", "@id", classificationID)
        ' The group gets no parent. AddItem turns Nothing into a Nothing value, which Execute
        ' writes as NULL.
        AddItem(conn, GroupID, Nothing, "24", "Structures", 0, classificationID)
        AddItem(conn, SubGroupID, GroupID, "24_67", "Walls", 0, classificationID)
        AddItem(conn, WorkSectionID, SubGroupID, "24_67_09", "Masonry walls", 3, classificationID)
        AddItem(conn, ClauseItemID, WorkSectionID, "24_67_09_13", "Brick walls", 0, classificationID)

        AddEntity(conn, SystemID, WorkSectionID, "Masonry wall system", 0)
        AddEntity(conn, ClauseID, ClauseItemID, "Facing brickwork", 4)
        ' The clause is tied to the system through LinkEntityToParentSystem and also classified
        ' under the clause item.
        Execute(conn, "INSERT INTO LinkEntityToParentSystem (EntityID, SystemID, IsExcluded) VALUES (@e, @s, 0)", "@e", ClauseID, "@s", SystemID)
        Execute(conn, "INSERT INTO LinkEntityToClassificationItem (EntityID, ClassificationItemID) VALUES (@e, @c)", "@e", ClauseID, "@c", ClauseItemID)

        AddKeyword(conn, SystemKeywordID, SystemID, "Description", "<Txt>Loadbearing brick wall</Txt>")
        ' The clause keyword is given an empty value, which the empty-keyword lookup test depends
        ' on.
        AddKeyword(conn, ClauseKeywordID, ClauseID, "Mortar", "")
        Execute(conn, "INSERT INTO LinkKeywordToEntity (ParentKeywordID, ChildEntityID, Excluded, SortOrder) VALUES (@k, @e, 0, 1)", "@k", SystemKeywordID, "@e", ClauseID)

        ' Both entities link to one source document at level 1 whose ServiceLevel is 7, the same
        ' value the technical change summary test passes in.
        Dim sourceID As Guid = Guid.NewGuid()
        Execute(conn, "INSERT INTO SourceDocument (SourceID, Title, ServiceLevel) VALUES (@id, 'Library', 7)", "@id", sourceID)
        Execute(conn, "INSERT INTO LinkEntityToSourceDocument (EntityID, SourceID, Level) VALUES (@e, @s, 1)", "@e", SystemID, "@s", sourceID)
        Execute(conn, "INSERT INTO LinkEntityToSourceDocument (EntityID, SourceID, Level) VALUES (@e, @s, 1)", "@e", ClauseID, "@s", sourceID)
    End Sub

    Private Shared Sub AddItem(conn As SQLiteConnection, id As Guid, parentID As Guid?, notation As String, title As String, type As Integer, classificationID As Guid)
        ' CObj is needed: If(parentID.HasValue, parentID.Value, Nothing) would be typed Guid, and
        ' its Nothing would become Guid.Empty instead of NULL.
        Execute(conn, "INSERT INTO ClassificationItem (ClassificationItemID, ParentID, Notation, Title, Type, ClassificationID, Excluded, CreatedDate) VALUES (@id, @p, @n, @t, @ty, @c, 0, @d)",
                "@id", id, "@p", If(parentID.HasValue, CObj(parentID.Value), Nothing), "@n", notation, "@t", title, "@ty", type, "@c", classificationID, "@d", New Date(2020, 1, 1))
    End Sub

    Private Shared Sub AddEntity(conn As SQLiteConnection, id As Guid, itemID As Guid, title As String, type As Integer)
        ' GuidanceID is built from the title with spaces turned to underscores; for example,
        ' "Facing brickwork" gives "G_Facing_brickwork".
        Execute(conn, "INSERT INTO Entity (EntityID, PrimaryClassificationItemID, Title, Type, GuidanceID, Excluded, IsUserClause, IsHeading, CreatedDate, SortOrder) VALUES (@id, @ci, @t, @ty, @g, 0, 0, 0, @d, 1)",
                "@id", id, "@ci", itemID, "@t", title, "@ty", type, "@g", "G_" & title.Replace(" ", "_"), "@d", New Date(2020, 1, 1))
    End Sub

    Private Shared Sub AddKeyword(conn As SQLiteConnection, id As Guid, entityID As Guid, name As String, value As String)
        ' QUAVOVEXKeywordID and GuidanceID are both "K_" plus the name; for example, "Mortar"
        ' gives "K_Mortar".
        Execute(conn, "INSERT INTO Keyword (KeywordID, ParentEntityID, KeywordName, KeywordValue, KeywordType, QUAVOVEXKeywordID, GuidanceID, SortOrder, Excluded, CreatedDate) VALUES (@id, @e, @n, @v, 2, @q, @g, 1, 0, @d)",
                "@id", id, "@e", entityID, "@n", name, "@v", value, "@q", "K_" & name, "@g", "K_" & name, "@d", New Date(2020, 1, 1))
    End Sub

    ''' <summary>
    ''' Opens the job as the host does: QUAVOVEXSpecMan.OpenSpecification, then CacheAccessor.PrimeCache.
    ''' </summary>
    Public Function Open(Optional ByVal prime As Boolean = True) As Specification
        ' Each call opens a new Specification that the caller must Close. prime:=False leaves the
        ' cache empty, for tests that only touch the file or the options table.
        Dim spec As Specification = New QUAVOVEXSpecMan().OpenSpecification(FileName, New UpgradeListener(), Nothing)
        If prime Then spec.CacheAccessor.PrimeCache(Me, New DoWorkEventArgs(New CacheListener()))
        Return spec
    End Function

    Public Sub AssertNoProblems()
        ' The failure message joins every captured line, so a failing test shows what was logged.
        Xunit.Assert.True(LoggedProblems.Count = 0, String.Join(Environment.NewLine, LoggedProblems))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The listener is removed first so later tests' logging is not captured here. An
        ' IOException from the delete is swallowed, so a file still held open leaves the folder
        ' behind rather than failing the test.
        Trace.Listeners.Remove(m_log)
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class

''' <summary>
''' A host's progress window: records progress and never cancels.
''' </summary>
Public Class CacheListener
    Implements ICacheProgress

    ''' <summary>
    ''' Messages records one entry per ProgressChanged report. UserState is joined with spaces if it
    ''' is a String array; any other state is recorded as an empty string.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub New()
        ' The worker is created so the library has a BackgroundWorker to report progress through;
        ' the listener itself never sets Cancel.
        Worker = New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        AddHandler Worker.ProgressChanged, Sub(s, e) Messages.Add(String.Join(" ", If(TryCast(e.UserState, String()), New String() {})))
    End Sub

    Public Property Worker As BackgroundWorker Implements ICacheProgress.Worker
    Public Property Cancel As Boolean Implements ICacheProgress.Cancel
    Public ReadOnly Property IsMarquee As Boolean Implements ICacheProgress.IsMarquee
    Public ReadOnly Property Result As Object Implements ICacheProgress.Result
    Public Sub SetCancelEnabled(state As Boolean) Implements ICacheProgress.SetCancelEnabled
    End Sub
    Public Sub SetBlock() Implements ICacheProgress.SetBlock
    End Sub
    Public Sub SetMarquee() Implements ICacheProgress.SetMarquee
    End Sub
    ''' <summary>
    ''' ErrorHandler rethrows, so an error the library hands to the listener fails the test instead
    ''' of being swallowed.
    ''' </summary>
    Public Sub ErrorHandler(ex As Exception) Implements ICacheProgress.ErrorHandler
        Throw ex
    End Sub
    ''' <summary>
    ''' The remaining callbacks do nothing, and both pickers return Nothing, so a path that asks the
    ''' host for a file or folder gets no choice.
    ''' </summary>
    Public Sub PrimeCache(objSpec As Specification) Implements ICacheProgress.PrimeCache
    End Sub
    Public Sub OpenOutlineSpec(objSpec As Specification) Implements ICacheProgress.OpenOutlineSpec
    End Sub
    Public Sub OpenSystem(objSpec As Specification, ByRef systemEntity As Entity) Implements ICacheProgress.OpenSystem
    End Sub
    Public Sub CacheSchedule(objSpec As Specification, ByRef schedule As Schedule) Implements ICacheProgress.CacheSchedule
    End Sub
    Public Sub CacheWorkSection(objSpec As Specification, workSection As ClassificationItem) Implements ICacheProgress.CacheWorkSection
    End Sub
    Public Function FilePicker(suggestedPath As String, suggestedFile As String, defaultExt As String, filter As String) As FilePickerResult Implements ICacheProgress.FilePicker
        Return Nothing
    End Function
    Public Function FolderPicker(suggestedPath As String) As FolderPickerResult Implements ICacheProgress.FolderPicker
        Return Nothing
    End Function
End Class

''' <summary>
''' A host's listener for opening a job: records what it is told.
''' </summary>
Public Class UpgradeListener
    Implements IUpgradeSpecProgress

    ''' <summary>
    ''' UpgradeRequiredCalls counts UpgradeRequired calls, and Errors keeps each exception passed to
    ''' ErrorOccurred.
    ''' </summary>
    Public UpgradeRequiredCalls As Integer
    Public Errors As New List(Of Exception)

    Public Event ProgressBarClosed() Implements IUpgradeSpecProgress.ProgressBarClosed
    Public Property Cancel As Boolean Implements IUpgradeSpecProgress.Cancel
    Public Property RequiredVersion As Version Implements IUpgradeSpecProgress.RequiredVersion
    Public Property CurrentVersion As Version Implements IUpgradeSpecProgress.CurrentVersion
    Public Property DoAdditionalWork As UpgradeSpecAdditionalWorkDeletgate Implements IUpgradeSpecProgress.DoAdditionalWork
    Public Sub Started(strMessage As String) Implements IUpgradeSpecProgress.Started
    End Sub
    Public Sub DisplayMessage(strMessage As String) Implements IUpgradeSpecProgress.DisplayMessage
    End Sub
    Public Sub DisplayMessageWithProgress(strMessage As String, intValue As Integer, intOfTotal As Integer) Implements IUpgradeSpecProgress.DisplayMessageWithProgress
    End Sub
    Public Sub ErrorOccurred(ex As Exception) Implements IUpgradeSpecProgress.ErrorOccurred
        Errors.Add(ex)
    End Sub
    Public Sub Finished() Implements IUpgradeSpecProgress.Finished
    End Sub
    Public Sub UpgradeRequired(strFileName As String, objRequiredVersion As Version) Implements IUpgradeSpecProgress.UpgradeRequired
        UpgradeRequiredCalls += 1
    End Sub
    ''' <summary>
    ''' SoftwareUpgradeRequired always answers False.
    ''' </summary>
    Public Function SoftwareUpgradeRequired(strFileName As String, objRequiredVersion As Version) As Boolean Implements IUpgradeSpecProgress.SoftwareUpgradeRequired
        Return False
    End Function
End Class

''' <summary>
''' Keeps the error and warning entries written to the trace log.
''' </summary>
Public Class LogCapture
    Inherits TraceListener

    Public ReadOnly Problems As New List(Of String)

    ''' <summary>
    ''' Write is ignored, so only whole lines passed to WriteLine are inspected.
    ''' </summary>
    Public Overrides Sub Write(message As String)
    End Sub

    Public Overrides Sub WriteLine(message As String)
        If message Is Nothing Then Exit Sub
        ' Only lines containing "[ERROR]", "[WARNING]" or "[Exception]", matched with case, are
        ' kept; everything else is dropped.
        If message.Contains("[ERROR]") OrElse message.Contains("[WARNING]") OrElse message.Contains("[Exception]") Then
            ' The lock guards the list because trace output can arrive from more than one thread,
            ' such as a background worker.
            SyncLock Problems
                Problems.Add(message)
            End SyncLock
        End If
    End Sub
End Class
