Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports WELRONOR.Perspective.ZipViewer
Imports Xceed.Grid
Imports Xunit

Public Class ZipViewerTests
    Implements IDisposable

    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "zv" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_strTemp As String = Path.Combine(m_strDir, "extract")
    Private ReadOnly m_strZip As String = Path.Combine(m_strDir, "pack.zip")
    Private ReadOnly m_form As New Form With {.Width = 800, .Height = 500}
    Private ReadOnly m_viewer As New ZipViewer With {.Dock = DockStyle.Fill}
    Private ReadOnly m_lstViewed As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(m_strDir)
        Using zip As ZipArchive = ZipFile.Open(m_strZip, ZipArchiveMode.Create)
            For Each kv In New Dictionary(Of String, String) From {
                    {"docs/readme.txt", "read me"}, {"docs/image.bin", "binary"}, {"top.txt", New String("x"c, 5000)}, {"../evil.txt", "escape"}}
                Using w As New StreamWriter(zip.CreateEntry(kv.Key).Open())
                    w.Write(kv.Value)
                End Using
            Next
        End Using
        m_form.Controls.Add(m_viewer)
        m_form.Show()
        AddHandler m_viewer.ViewFile, Sub(f) m_lstViewed.Add(f)
        m_viewer.ViewableFileList = New String() {"TXT"}
        m_viewer.ZipTempPathname = m_strTemp
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
        Directory.Delete(m_strDir, True)
    End Sub

    Private ReadOnly Property Grid As GridControl
        Get
            Return DirectCast(m_viewer.Controls("ZipControl"), GridControl)
        End Get
    End Property

    Private ReadOnly Property View As DataGridView
        Get
            Return Grid.Controls.OfType(Of DataGridView)().Single()
        End Get
    End Property

    Private Function RowOf(ByVal strFile As String) As DataRow
        Return Grid.DataRows.Single(Function(r) CStr(r.Cells(1).Value) = strFile)
    End Function

    ''' <summary>Double-clicks the Filename cell of the file's line on screen.</summary>
    Private Sub DoubleClick(ByVal strFile As String)
        Dim nLine As Integer = View.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(1).Value) = strFile).Index
        GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(View, New Object() {New DataGridViewCellEventArgs(1, nLine)})
    End Sub

    <Fact>
    Public Sub LoadZip_ListsTheFilesGroupedByFolder()
        m_viewer.LoadZip(m_strZip)
        Assert.Equal(New String() {"readme.txt", "image.bin", "top.txt", "evil.txt"},
                     Grid.DataRows.Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
        Dim top As DataRow = RowOf("top.txt")
        Assert.Equal("", CStr(top.Cells(0).Value))
        Assert.Equal("5,000", CStr(top.Cells(4).Value))
        Assert.Equal(".txt", CStr(top.Cells(3).Value))
        Assert.Equal("TXT", CStr(top.Cells(6).Value))
        Assert.EndsWith("%", CStr(top.Cells(7).Value))
        Assert.NotEqual("0%", CStr(top.Cells(7).Value))
        Assert.Equal("docs", CStr(RowOf("readme.txt").Cells(0).Value))
        ' Three folders ("docs", "", "..") each get a header line above their files.
        Assert.Equal(7, View.Rows.Count)
        Assert.Contains(View.Rows.Cast(Of DataGridViewRow)(), Function(r) CStr(r.Cells(1).Value) = "docs 2  file(s)")
    End Sub

    <Fact>
    Public Sub DoubleClick_ExtractsAViewableEntryAndRaisesViewFile()
        m_viewer.LoadZip(m_strZip)
        DoubleClick("readme.txt")
        Dim strExpected As String = Path.Combine(Path.Combine(m_strTemp, "docs"), "readme.txt")
        Assert.Equal(New String() {strExpected}, m_lstViewed.ToArray())
        Assert.Equal("read me", File.ReadAllText(strExpected))

        DoubleClick("image.bin")
        Assert.Single(m_lstViewed)
    End Sub

    <Fact>
    Public Sub DoubleClick_RefusesAnEntryOutsideTheTempFolder()
        m_viewer.LoadZip(m_strZip)
        DoubleClick("evil.txt")
        Assert.Empty(m_lstViewed)
        Assert.False(File.Exists(Path.Combine(m_strDir, "evil.txt")))
    End Sub

    <Fact>
    Public Sub DoubleClick_OnAnEntryThatFailsToExtract_RaisesNoViewFile()
        ' The CRC in the first entry's local header (offset 14) is changed, so extracting
        ' docs/readme.txt ends in a CRC error.
        Dim strBad As String = Path.Combine(m_strDir, "bad.zip")
        Dim abytZip As Byte() = File.ReadAllBytes(m_strZip)
        abytZip(14) = CByte(abytZip(14) Xor &HFF)
        File.WriteAllBytes(strBad, abytZip)

        m_viewer.LoadZip(strBad)
        DoubleClick("readme.txt")
        Assert.Empty(m_lstViewed)
    End Sub

    <Fact>
    Public Sub LoadZip_OfABrokenArchive_LeavesTheFileClosed()
        Dim strBroken As String = Path.Combine(m_strDir, "broken.zip")
        ' Cut inside the first entry's header, so reading the first entry fails.
        File.WriteAllBytes(strBroken, File.ReadAllBytes(m_strZip).Take(40).ToArray())

        m_viewer.LoadZip(strBroken)
        Using objFile As New FileStream(strBroken, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
    End Sub

    <Fact>
    Public Sub ViewMenu_ViewsTheCurrentRowWhenItsTypeIsViewable()
        m_viewer.LoadZip(m_strZip)
        Dim menu As ContextMenuStrip = Grid.ContextMenuStrip
        Dim mnuView As ToolStripItem = menu.Items(0)

        Grid.CurrentRow = RowOf("image.bin")
        menu.Show(m_viewer, New Point(5, 5))
        Assert.False(mnuView.Enabled)
        menu.Close()

        Grid.CurrentRow = RowOf("top.txt")
        menu.Show(m_viewer, New Point(5, 5))
        Assert.True(mnuView.Enabled)
        mnuView.PerformClick()
        menu.Close()
        Assert.Equal(New String() {Path.Combine(m_strTemp, "top.txt")}, m_lstViewed.ToArray())
    End Sub

    <Fact>
    Public Sub LoadZip_WithNoTempFolderSet_UsesAndHouseKeepsTheSharedOne()
        Dim strShared As String = Path.Combine(Path.GetTempPath(), "QUAVOVEX Perspective\ZipViewer")
        Directory.CreateDirectory(strShared)
        Dim strOld As String = Path.Combine(strShared, "old.txt")
        File.WriteAllText(strOld, "old")
        File.SetLastWriteTime(strOld, DateTime.Now.AddDays(-3))
        m_viewer.ZipTempPathname = ""

        m_viewer.LoadZip(m_strZip)

        Assert.Equal(strShared, m_viewer.ZipTempPathname)
        Assert.False(File.Exists(strOld))
    End Sub

    <Fact>
    Public Sub Resize_GivesTheFilenameColumnTheRemainingWidth()
        m_viewer.LoadZip(m_strZip)
        Dim filename As Column = Grid.Columns("Filename")
        Dim others As Integer = Grid.Columns.Where(Function(c) c IsNot filename).Sum(Function(c) c.Width)

        m_form.Width = others + 600
        Application.DoEvents()
        Assert.Equal(m_viewer.ClientRectangle.Width - others, filename.Width)
        Assert.Equal(filename.Width, View.Columns(1).Width)

        m_form.Width = others + 100
        Application.DoEvents()
        Assert.Equal(filename.MinWidth, filename.Width)
    End Sub

End Class
