Imports System.Data.EntityClient
Imports System.Data.SQLite
Imports System.IO
Imports LorviVan.Domain
Imports LorviVan.Repositories
Imports Xunit

''' <summary>Opening a job file through the context, and the write lock on a network path.</summary>
Public Class ConnectionTests

    <Fact>
    Public Sub JobFileOpensThroughTheContext()
        Using job As New JobFile
            ' A new job file is expected to hold exactly one document, with ID 1, at version
            ' "1.5".
            Assert.Equal("1.5", DocumentRepository.GetDocumentVersionByID(job.Url, 1))
            Assert.Equal(1, DocumentRepository.GetDocumentCount(job.Url))
        End Using
    End Sub

    <Fact>
    Public Sub SqlServerAddressIsRefused()
        ' A pipe-separated server address is refused with an ArgumentException before any
        ' connection is tried.
        Dim ex = Assert.Throws(Of ArgumentException)(Sub() ConnectionFactory.GetObjectContext("server|catalog|user|password"))
        Assert.Contains("no longer supported", ex.Message)
    End Sub

    <Fact>
    Public Sub MissingJobFileIsALostConnection()
        Dim bRaised As Boolean = False
        ' The handler is kept in a variable so the same delegate can be removed. The event is
        ' Shared, so a handler left attached would fire in other tests.
        Dim handler As clsLostConnectionHandler.LostConnectionEventHandler = Sub() bRaised = True
        AddHandler clsLostConnectionHandler.LostConnection, handler
        Try
            ' The GUID folder is never created, so this path cannot exist.
            Dim strUrl As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "gone.spex")
            Assert.Throws(Of LorviVanLostConnectionException)(Sub() EntityRepository.GetAllLockedEntities(strUrl))
            Assert.True(bRaised)
        Finally
            RemoveHandler clsLostConnectionHandler.LostConnection, handler
        End Try
    End Sub

    <Fact>
    Public Sub WriteLockTakesALockFileOnlyOnANetworkPath()
        Using job As New JobFile
            Dim strLock As String = Path.ChangeExtension(job.Url, ".lock")
            ConnectionFactory.GetWriteLock(job.Url)
            ConnectionFactory.CloseLockFile()
            Assert.False(File.Exists(strLock))

            ' A UNC-style path ("//" + the local path is the same file on Linux).
            Dim strNetworkUrl As String = "/" & job.Url
            ConnectionFactory.GetWriteLock(strNetworkUrl)
            Try
                Assert.True(File.Exists(strLock))
                ' An exclusive open fails while GetWriteLock holds the file, which shows the lock
                ' is really held.
                Assert.Throws(Of IOException)(Sub() File.Open(strLock, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose())
            Finally
                ConnectionFactory.CloseLockFile()
            End Try
            ' FileMode.Open would throw if the file were gone, so after closing, the lock file
            ' remains but is free.
            File.Open(strLock, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub SecondThreadsSaveWaitsForTheFirstThreadsWriteLock()
        Using job As New JobFile
            Dim strNetworkUrl As String = "/" & job.Url
            Dim strLock As String = Path.ChangeExtension(job.Url, ".lock")
            ConnectionFactory.GetWriteLock(strNetworkUrl)
            Dim otherSave As Task
            Try
                otherSave = Task.Run(Sub()
                                         ConnectionFactory.GetWriteLock(strNetworkUrl)
                                         ConnectionFactory.CloseLockFile()
                                     End Sub)
                ' The result is ignored: the half-second wait only gives the other thread time to
                ' block while the lock is still held here.
                otherSave.Wait(500)
                Assert.Throws(Of IOException)(Sub() File.Open(strLock, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose())
            Finally
                ConnectionFactory.CloseLockFile()
            End Try
            ' Once this thread releases the lock, the other thread must take it and free it within
            ' ten seconds.
            Assert.True(otherSave.Wait(10000))
        End Using
    End Sub

    <Fact>
    Public Sub NetworkWriteLockSitsBesideTheJobFileAndIsFreedWhenASaveFails()
        Using job As New JobFile(Path.Combine(Path.GetTempPath(), "LorviVanTests", "Site's job " & Guid.NewGuid().ToString("N")))
            Dim strJob As String = Path.Combine(job.Folder, "JOB.SPEX")
            File.Move(job.Url, strJob)
            Dim strNetworkUrl As String = "/" & strJob
            ' The lock takes the job file's name without its extension: JOB.SPEX gives JOB.lock in
            ' the same folder.
            Dim strLock As String = Path.Combine(job.Folder, "JOB.lock")
            ContractRepository.AddContract(strNetworkUrl, Contract.CreateContract(Guid.NewGuid, "C1", "Main works"))
            Assert.True(File.Exists(strLock))

            ' Another client is writing the job file, so this save fails after a second.
            Using objContext = ConnectionFactory.GetObjectContext(strNetworkUrl)
                ' DefaultTimeout is in seconds. The test relies on this setting reaching the
                ' connection that the next AddContract for this URL uses, so that a busy file
                ' fails after one second.
                CType(CType(objContext.Connection, EntityConnection).StoreConnection, SQLiteConnection).DefaultTimeout = 1
            End Using
            Using conn As New SQLiteConnection("Data Source=" & strJob)
                conn.Open()
                ' The exclusive transaction on a separate connection blocks the save until this
                ' connection is disposed, which rolls it back.
                JobFile.Execute(conn, "BEGIN EXCLUSIVE")
                Assert.Throws(Of LorviVanException)(Sub() ContractRepository.AddContract(strNetworkUrl, Contract.CreateContract(Guid.NewGuid, "C2", "Fit-out")))
            End Using
            ' The failed save must still have freed the lock, or this exclusive open would throw.
            File.Open(strLock, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()

            ' Expected to return True because this URL was used above.
            Assert.True(ConnectionFactory.RemoveConnection(strNetworkUrl))
        End Using
    End Sub

End Class
