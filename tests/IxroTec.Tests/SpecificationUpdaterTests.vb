Imports System.Data.SQLite
Imports System.IO
Imports IxroTec
Imports Xunit

''' <summary>
''' xUnit builds a new instance of this class for every test, so each test gets its own folder and
''' its own spec and actions files.
''' </summary>
Public Class SpecificationUpdaterTests

    ''' <summary>
    ''' The "N" format gives 32 hex digits with no hyphens, so the folder name is unique per
    ''' instance and safe in a path.
    ''' </summary>
    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "IxroTecTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_strDir)
    End Sub

    ' A specification file with the Document row the updater reads.
    Private Function MakeSpec(strVersion As String) As String
        ' Each call gets a random file name, so a test could make several specs in the same folder
        ' without one overwriting another.
        Dim strFile As String = Path.Combine(m_strDir, Guid.NewGuid().ToString("N") & ".spex")
        ' SQLite creates the file on Open when it does not exist yet, so no empty file has to be
        ' made first.
        Using objConn As New SQLiteConnection("Data Source=" & strFile)
            objConn.Open()
            Using objCmd As New SQLiteCommand("CREATE TABLE Document (ID INTEGER PRIMARY KEY, Title TEXT, DatabaseVersion TEXT); " &
                                              "INSERT INTO Document VALUES (1, @title, @version);", objConn)
                objCmd.Parameters.AddWithValue("@title", "Office block")
                objCmd.Parameters.AddWithValue("@version", strVersion)
                objCmd.ExecuteNonQuery()
            End Using
        End Using
        Return strFile
    End Function

    Private Function MakeActions(strXml As String) As String
        ' The name is fixed, so a second call in the same test would overwrite the first actions
        ' file.
        Dim strFile As String = Path.Combine(m_strDir, "actions.xml")
        File.WriteAllText(strFile, strXml)
        Return strFile
    End Function

    ''' <summary>
    ''' Opens its own connection for each query, so the test sees only what the updater committed to
    ''' disk. ExecuteScalar returns the first column of the first row: a SQL NULL comes back as
    ''' DBNull.Value, and a SQLite integer as a Long (hence 3L below).
    ''' </summary>
    Private Shared Function Scalar(strFile As String, strSql As String) As Object
        Using objConn As New SQLiteConnection("Data Source=" & strFile)
            objConn.Open()
            Using objCmd As New SQLiteCommand(strSql, objConn)
                Return objCmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Const TWO_ACTIONS As String =
        "<updateActions>" &
        "<action version='1.2.0.0'><transaction desc='add'>ALTER TABLE Document ADD COLUMN Stage INTEGER;</transaction></action>" &
        "<action version='1.3.0.0'><transaction rowsAffected='1'>UPDATE Document SET Stage = 3;</transaction></action>" &
        "</updateActions>"

    <Fact>
    Public Sub OpensSpecificationAndReadsTitleAndVersion()
        Dim objUpdater As New clsSpecificationUpdater()
        Dim strFile As String = MakeSpec("1.1.0.0")
        Assert.True(objUpdater.LoadSpecFile(strFile))
        Assert.Equal(strFile, objUpdater.FilePath)
        Assert.Equal("Office block", objUpdater.SpecTitle)
        Assert.Equal("1.1.0.0", objUpdater.FileVersion)
        ' The setter only changes the in-memory version here; the test reads the same value
        ' straight back.
        objUpdater.FileVersion = "1.5.0.0"
        Assert.Equal("1.5.0.0", objUpdater.FileVersion)
        ' After disconnecting, the title reads as an empty string, not Nothing.
        objUpdater.DisconnectFromSpec()
        Assert.Equal("", objUpdater.SpecTitle)
    End Sub

    <Fact>
    Public Sub EmbeddedActionsUpdateToLatest()
        Dim objUpdater As New clsSpecificationUpdater()
        Dim strFile As String = MakeSpec("1.0.0.0")
        Assert.True(objUpdater.LoadUpdateXmlFile())
        objUpdater.LoadSpecFile(strFile)
        Dim strInfo As String = Nothing
        ' strInfo receives the updater's message text; the later tests read it after each call.
        Assert.Equal(clsSpecificationUpdater.UpdateResult.SUCCEEDED, objUpdater.Update(strInfo))
        Assert.Equal("1.5", objUpdater.FileVersion)
    End Sub

    <Fact>
    Public Sub FileActionsUpToGivenVersionOnly()
        Dim objUpdater As New clsSpecificationUpdater()
        Dim strFile As String = MakeSpec("1.1.0.0")
        Assert.True(objUpdater.LoadUpdateXmlFile(MakeActions(TWO_ACTIONS)))
        objUpdater.LoadSpecFile(strFile)
        Dim strInfo As String = Nothing
        Assert.Equal(clsSpecificationUpdater.UpdateResult.SUCCEEDED, objUpdater.Update(strInfo, New Version(1, 2, 0, 0)))
        ' The column was added, but the 1.3 action did not run.
        Assert.True(IsDBNull(Scalar(strFile, "SELECT Stage FROM Document")))
        ' Update does not write the version back; the caller does.
        objUpdater.FileVersion = "1.2.0.0"
        Assert.Equal(clsSpecificationUpdater.UpdateResult.SUCCEEDED, objUpdater.Update(strInfo, New Version(1, 3, 0, 0)))
        Assert.Equal(3L, Scalar(strFile, "SELECT Stage FROM Document"))
    End Sub

    <Fact>
    Public Sub RowCountMismatchAndSameVersionAreWarnings()
        Dim objUpdater As New clsSpecificationUpdater()
        Dim strFile As String = MakeSpec("1.1.0.0")
        ' rowsAffected says 5, but the table has one row. The test expects a warning rather than a
        ' failure, and the change still committed (checked below).
        objUpdater.LoadUpdateXmlFile(MakeActions(
            "<updateActions><action version='1.2.0.0'><transaction rowsAffected='5'>UPDATE Document SET Title = 'x';</transaction></action></updateActions>"))
        objUpdater.LoadSpecFile(strFile)
        Dim strInfo As String = Nothing
        Assert.Equal(clsSpecificationUpdater.UpdateResult.SUCCEEDED_WITH_WARNINGS, objUpdater.Update(strInfo))
        Assert.Contains("expected 5, got 1", strInfo)
        Assert.Equal("x", Scalar(strFile, "SELECT Title FROM Document"))
        ' FileVersion was never written back after the first update, so it is still 1.1.0.0. A
        ' target equal to the current version is expected to give a warning, not success or
        ' failure.
        Assert.Equal(clsSpecificationUpdater.UpdateResult.SUCCEEDED_WITH_WARNINGS, objUpdater.Update(strInfo, New Version(1, 1, 0, 0)))
    End Sub

    <Fact>
    Public Sub FailedStatementRollsBackTheWholeUpdate()
        Dim objUpdater As New clsSpecificationUpdater()
        Dim strFile As String = MakeSpec("1.1.0.0")
        ' The first action would succeed on its own; the second fails because the table does not
        ' exist.
        objUpdater.LoadUpdateXmlFile(MakeActions(
            "<updateActions>" &
            "<action version='1.2.0.0'><transaction>UPDATE Document SET Title = 'changed';</transaction></action>" &
            "<action version='1.3.0.0'><transaction>UPDATE NoSuchTable SET X = 1;</transaction></action>" &
            "</updateActions>"))
        objUpdater.LoadSpecFile(strFile)
        Dim strInfo As String = Nothing
        Assert.Equal(clsSpecificationUpdater.UpdateResult.FAILED, objUpdater.Update(strInfo))
        Assert.Equal("Failed SQL execution", strInfo)
        Assert.Equal("Office block", Scalar(strFile, "SELECT Title FROM Document"))
    End Sub

    <Fact>
    Public Sub UpdateFailsWithoutActionsOrSpecification()
        Dim objUpdater As New clsSpecificationUpdater()
        Dim strInfo As String = Nothing
        ' Fixes the check order: with neither file loaded, the message is about the XML, and only
        ' once it is loaded does the missing specification show up.
        Assert.Equal(clsSpecificationUpdater.UpdateResult.FAILED, objUpdater.Update(strInfo))
        Assert.Equal("XML file not loaded", strInfo)
        objUpdater.LoadUpdateXmlFile()
        Assert.Equal(clsSpecificationUpdater.UpdateResult.FAILED, objUpdater.Update(strInfo))
        Assert.Equal("Specification file not loaded", strInfo)
    End Sub

End Class
