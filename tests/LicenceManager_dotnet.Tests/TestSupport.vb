Imports Xunit
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32
Imports LicenceManager_dotnet

''' <summary>
''' Closes every dialog the code under test opens (message boxes, modal forms) from a timer, and
''' keeps their captions and texts so a test can see which one was shown. A test never blocks.
''' </summary>
Public NotInheritable Class DialogCloser
    Implements IDisposable

    Private ReadOnly m_tmr As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly m_keep As Form
    Public ReadOnly Shown As New List(Of String)

    Public Sub New(Optional ByVal keepOpen As Form = Nothing)
        m_keep = keepOpen
        AddHandler m_tmr.Tick, AddressOf CloseDialogs
        m_tmr.Start()
    End Sub

    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If frm Is m_keep Then Continue For
            ' A message box keeps its text in its own fields rather than in a control.
            Dim texts = frm.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
                .Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(frm)))
            Shown.Add(frm.GetType().Name & ": " & frm.Text & " " & String.Join(" ", texts.Concat(ControlTexts(frm))))
            frm.Close()
        Next
    End Sub

    Private Shared Function ControlTexts(ByVal parent As Control) As IEnumerable(Of String)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c.Text}.Concat(ControlTexts(c)))
    End Function

    Public ReadOnly Property AllText As String
        Get
            Return String.Join(vbLf, Shown)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmr.Stop()
        m_tmr.Dispose()
    End Sub
End Class

''' <summary>
''' A licence store in a new temp folder, and an HKLM settings key that points at it (the
''' settings the licence manager reads on start). Both are removed afterwards. Runs in en-GB,
''' the locale the licence manager requires.
''' </summary>
Public MustInherit Class StoreTestBase
    Implements IDisposable

    Protected Const PRODUCT As String = "ContractAdministratorStandard"
    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "lmtest-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly SettingsKey As String = "Software\LicenceManagerTests\" & Guid.NewGuid().ToString("N")
    Protected Const FILE_NAME As String = "LicStore.gzd"
    Private ReadOnly m_oldCulture As CultureInfo = Thread.CurrentThread.CurrentCulture

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(SettingsKey)
            key.SetValue("LicenceFileDrive", Path.GetDirectoryName(Folder))
            key.SetValue("LicenceFileDirectory", Path.GetFileName(Folder))
            key.SetValue("LicenceFileName", FILE_NAME)
            key.SetValue("BackupPath", "")
        End Using
    End Sub

    ''' <summary>The store path as the manager builds it (drive \ directory \ file name).</summary>
    Protected ReadOnly Property StorePath As String
        Get
            Return Path.GetDirectoryName(Folder) & "\" & Path.GetFileName(Folder) & "\" & FILE_NAME
        End Get
    End Property

    Protected Function NewStore() As clsLicenceStore
        Dim store As New clsLicenceStore
        store.CreateLicenceFile(StorePath)
        store.OpenStore(StorePath)
        Return store
    End Function

    ''' <summary>
    ''' A licence record for the test product. Its host ID is never this machine's volume serial,
    ''' so no licence made here passes the licence checks.
    ''' </summary>
    Protected Function TestLicence(ByVal expiry As Date, ByVal lastUsed As Date) As clsLicence
        Return New clsLicence With {
            .ProductID = "ContractAdministrator", .ServiceLevel = "Standard", .Seats = 3,
            .ExpiryDate = expiry.ToString("dd/MM/yyyy"), .GracePeriod = -30, .ReminderPeriod = 30,
            .InceptionDate = Now.AddYears(-1).ToString("dd/MM/yyyy HH:mm:ss"),
            .DateLastUsed = lastUsed.ToString("dd/MM/yyyy HH:mm:ss"), .IsStandalone = "false",
            .PathToLicence = StorePath, .LicenceFileDrive = Path.GetDirectoryName(Folder),
            .LicenceFileDirectory = Path.GetFileName(Folder), .LicenceFileName = FILE_NAME,
            .HostComputerID = "00000000"}
    End Function

    ''' <summary>Installs the licence as the wizard's Finish does, creating the store file.</summary>
    Protected Sub StoreLicence(ByVal licence As clsLicence)
        Call New clsLicenceManager().CreateLicence(licence)
    End Sub

    ''' <summary>A manager started from the test's settings key with dialogs hidden.</summary>
    Protected Function StartedManager() As clsLicenceManager
        Dim manager As New clsLicenceManager(clsLicenceManager.Product.ContractAdministrator)
        Dim objProduct As clsProduct = manager.GetProduct(PRODUCT)
        Assert.True(manager.InitializeLicenceManager(SettingsKey, True, objProduct))
        Return manager
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = m_oldCulture
        Registry.LocalMachine.DeleteSubKeyTree(SettingsKey, False)
        Using parent As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\LicenceManagerTests")
            If parent IsNot Nothing AndAlso parent.SubKeyCount = 0 Then Registry.LocalMachine.DeleteSubKey("Software\LicenceManagerTests", False)
        End Using
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
