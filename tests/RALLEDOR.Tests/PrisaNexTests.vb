Imports System.IO
Imports Xunit

''' <summary>The Viewer program's command line, handed to its main window as it starts.</summary>
Public Class PrisaNexTests
    Implements IDisposable

    ''' <summary>
    ''' The field initializer builds a new main window for each test, because xUnit creates a new
    ''' test class instance per test. Dispose releases it.
    ''' </summary>
    Private ReadOnly m_frmMain As Form = New PrisaNex.frmMain(False)

    Public Sub New()
        m_frmMain.Show()
        ' Pending messages are pumped so the window is fully shown before any test parses
        ' arguments.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_frmMain.Dispose()
    End Sub

    Private ReadOnly Property Viewer As RALLEDOR.ucDocumentViewer
        Get
            ' The viewer control is read by reflection through Member, which tries a property and
            ' then a field, public or not.
            Return DirectCast(Member(m_frmMain, "UcDocumentViewer1"), RALLEDOR.ucDocumentViewer)
        End Get
    End Property

    Private Sub Parse(ParamArray args As String())
        ' The private method is invoked by reflection. The string array is wrapped as its single
        ' argument, and the first element is the program name, as in a real command line.
        m_frmMain.GetType().GetMethod("ParseCommandLineArguments", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(m_frmMain, New Object() {args})
        ' A specification is opened on in the background, as the program's message loop runs.
        Assert.True(WaitFor(Function() Not Viewer.ViewerIsBusyInBackground))
    End Sub

    <Fact>
    Public Sub OpenSwitchAndAnnotatorForm_OpenTheFileTheyName()
        Dim strSpec As String = MakeSpec()
        Parse("PrisaNex.exe", "-o", strSpec)
        Assert.Equal(strSpec, Viewer.DocumentFileName)

        Dim strSpaced As String = Path.Combine(Path.GetDirectoryName(strSpec), "my job.spec")
        File.Copy(strSpec, strSpaced)
        ' Each space in the path is replaced by "||", for example "my job.spec" becomes
        ' "my||job.spec". The assertion shows the viewer turns it back into the real path.
        Parse("PrisaNex.exe", "\an", strSpaced.Replace(" ", "||"))
        Assert.Equal(strSpaced, Viewer.DocumentFileName)
        Assert.Equal("Office refurbishment", Viewer.DocumentTitle)
    End Sub

    <Fact>
    Public Sub PrintNewAndAboutSwitches_PublishStartAfreshAndShowTheAboutBox()
        ' ShownForms closes every form except the main window, so the print options dialog opened
        ' by -p cannot block the test.
        Dim names = ShownForms(Sub() Parse("PrisaNex.exe", "-p", MakeSpec()), m_frmMain)
        Assert.Contains("frmPrintOptions", names)

        Parse("PrisaNex.exe", "-n")
        ' The -n switch takes the viewer back to its start page.
        Assert.True(Viewer.wbStartupPage.Visible)

        names = ShownForms(Sub() Parse("PrisaNex.exe", "-a"), m_frmMain)
        ' The exact array checks that -a opens the about box and no other window.
        Assert.Equal({"frmAbout"}, names.ToArray())
    End Sub

End Class
