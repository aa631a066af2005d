Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Xunit
Imports LicenceManager_dotnet

''' <summary>
''' StoreTestBase gives each test a fresh temp folder, an HKLM settings key pointing at it and the
''' en-GB culture, and undoes all three on Dispose.
''' </summary>
Public Class LicenceManagerTests
    Inherits StoreTestBase

    <Fact>
    Public Sub InitialiseOpensTheStoreNamedInTheSettings()
        ' The store file must exist and be committed before InitializeLicenceManager looks for it
        ' at the settings path.
        NewStore().Commit()
        Dim manager As clsLicenceManager = StartedManager()
        ' The path comes from the drive, directory and file name values the base class wrote to
        ' the settings key.
        Assert.Equal(StorePath, manager.GetPathToLicenceStoreFile())
        Assert.Equal(0, manager.GetAllLicenceNames().Count)
    End Sub

    <Fact>
    Public Sub InitialiseRefusesSettingsWhoseStoreIsMissing()
        ' No store file was created here, so the settings point at a missing file. With True (the
        ' flag StartedManager uses to hide dialogs), the test expects a refusal with no dialog at
        ' all.
        Dim manager As New clsLicenceManager()
        Using closer As New DialogCloser()
            Assert.False(manager.InitializeLicenceManager(SettingsKey, True, manager.GetProduct(PRODUCT)))
            Assert.Empty(closer.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub InitialiseWithoutSettingsRunsTheFirstLicenceWizard()
        ' Removing the key leaves no settings to read. The base Dispose deletes with
        ' throwOnMissing set to False, so the already-missing key causes no error.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(SettingsKey)
        Dim manager As New clsLicenceManager()
        Using closer As New DialogCloser()
            Assert.False(manager.InitializeLicenceManager(SettingsKey, False, manager.GetProduct(PRODUCT)))
            Assert.Contains(closer.Shown, Function(s) s.StartsWith("frmLicenceWizard"))
        End Using
    End Sub

    <Fact>
    Public Sub RequestIsRefusedOutsideTheUkLocale()
        NewStore().Commit()
        Dim manager As clsLicenceManager = StartedManager()
        ' The culture is changed after start-up; the base class restores the old culture in
        ' Dispose.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Using closer As New DialogCloser()
            Assert.Null(manager.RequestLicenceToken(PRODUCT, True))
            Assert.Contains("English (UK)", closer.AllText)
        End Using
        Assert.False(manager.HasToken)
    End Sub

    <Fact>
    Public Sub RequestIsRefusedForAStoreWithNoLicence()
        ' An empty store has no licence for the product, so no token can be issued.
        NewStore().Commit()
        Dim manager As clsLicenceManager = StartedManager()
        Using closer As New DialogCloser()
            Assert.Null(manager.RequestLicenceToken(PRODUCT, True))
        End Using
        Assert.False(manager.HasToken)
    End Sub

    ' Each licence fails one check: expiry past the grace period (refused silently with dialogs
    ' hidden), a clock rolled back from the last use, a licence in date on another volume. Inside
    ' the grace period, and in the last month, the expiry box warns before the volume check refuses.
    <Theory>
    <InlineData(-60, 0, "")>
    <InlineData(-10, 0, "end of the grace period in 20 day(s)")>
    <InlineData(10, 0, "will soon expire")>
    <InlineData(365, 120, "clock has been rolled back")>
    <InlineData(365, 0, "not stored on the machine")>
    Public Sub RequestIsRefusedForALicenceThatFailsItsChecks(ByVal expiryDays As Integer, ByVal lastUsedMinutesAhead As Integer, ByVal message As String)
        ' The test licence's host ID never matches, so every row ends refused; the rows differ in
        ' which check speaks first. With GracePeriod -30 and expiry 10 days ago, 30 - 10 = 20 days
        ' of grace remain. At -60, the grace period ended 30 days ago and the refusal is silent.
        ' Last use 120 minutes in the future reads as a rolled-back clock.
        StoreLicence(TestLicence(Today.AddDays(expiryDays), Now.AddMinutes(lastUsedMinutesAhead)))
        Dim manager As clsLicenceManager = StartedManager()
        Using closer As New DialogCloser()
            Assert.Null(manager.RequestLicenceToken(PRODUCT, True))
            If message = "" Then
                Assert.Empty(closer.Shown)
            Else
                Assert.Contains(message, closer.AllText)
            End If
        End Using
        Assert.False(manager.HasToken)
        Dim store As New clsLicenceStore
        store.OpenStore(StorePath)
        ' Reopening the store from disk shows that the refused request left no token behind.
        Assert.Equal(0, store.TokenCount(PRODUCT))
    End Sub

    <Fact>
    Public Sub PollingAnExpiredLicenceLosesContactWithTheStore()
        ' Expired 60 days ago, which is past the 30-day grace period, so polling cannot keep the
        ' licence.
        StoreLicence(TestLicence(Today.AddDays(-60), Now))
        Dim manager As clsLicenceManager = StartedManager()
        manager.ProductName = PRODUCT
        Dim lost As Boolean = False
        AddHandler manager.LostContactWithLicenceStore, Sub() lost = True
        Using closer As New DialogCloser()
            ' Called directly, as a timer tick would call it, with a null sender and empty event
            ' args.
            manager.PollLicenceToken(Nothing, EventArgs.Empty)
            Assert.Contains("lost contact", closer.AllText)
        End Using
        Assert.True(lost)
        ' Losing contact also clears the manager's settings.
        Assert.Null(manager.LicenceManagerSettings)
    End Sub

    ' The seat goes back to the store when the last instance on this machine closes.
    <Theory>
    <InlineData(1, 0)>
    <InlineData(2, 1)>
    Public Sub ReturnTokenGivesTheSeatBackWhenTheLastInstanceCloses(ByVal usage As Integer, ByVal tokensLeft As Integer)
        Dim store As clsLicenceStore = NewStore()
        store.CreateLicenceStorage(PRODUCT)
        ' The token key is the user name followed by the host computer ID for the executable's
        ' folder; the test expects ReturnLicenceToken to find the token under this key.
        Dim machineID As String = Environment.UserName & New clsLicenceManagerSettings().ReturnHostComputerId(Path.GetDirectoryName(Application.ExecutablePath))
        Dim token As New clsLicenceToken
        token.Init(PRODUCT, machineID)
        ' The usage count is the number of open instances on this machine. Usage 1 returns the
        ' seat, leaving 0 tokens; usage 2 keeps the token, with its usage down to 1.
        token.UsageCount = usage
        store.SetLicenceTokenInStore(PRODUCT, token, machineID)
        store.Commit()

        Dim manager As clsLicenceManager = StartedManager()
        manager.ProductName = PRODUCT
        manager.ReturnLicenceToken()

        ' Reopening reads what the manager committed, not this object's earlier view of the store.
        store.OpenStore(StorePath)
        Assert.Equal(tokensLeft, store.TokenCount(PRODUCT))
        If tokensLeft > 0 Then Assert.Equal(usage - 1, store.GetLicenceTokenFromStore(PRODUCT, machineID).UsageCount)
    End Sub

    <Fact>
    Public Sub FlushZombiesFreesOnlySeatsThatStoppedPolling()
        Dim store As clsLicenceStore = NewStore()
        store.CreateLicenceStorage(PRODUCT)
        For Each id As String In {"live", "crashed"}
            Dim token As New clsLicenceToken
            token.Init(PRODUCT, id)
            store.SetLicenceTokenInStore(PRODUCT, token, id)
        Next
        store.Commit()
        ' A machine that stopped polling an hour ago (its stamp is written into the file directly).
        Dim zombie As clsLicenceToken = store.GetLicenceTokenFromStore(PRODUCT, "crashed")
        ' One hour ago, written in the same dd/MM/yyyy HH:mm:ss form used for the other dates in
        ' these tests.
        zombie.TimeLastPolled = Now.AddHours(-1).ToString("dd/MM/yyyy HH:mm:ss")
        ' The stamp is written as UTF-8 straight into the token's stream, at
        ' PRODUCT/LicenceTokenStorage/crashed in the compound file. SetLength(0) comes first so no
        ' tail of longer old text survives.
        Using root As OpenMcdf.RootStorage = OpenMcdf.RootStorage.Open(Path.Combine(Folder, FILE_NAME), FileMode.Open)
            Using stream As OpenMcdf.CfbStream = root.OpenStorage(PRODUCT).OpenStorage("LicenceTokenStorage").OpenStream("crashed")
                Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(zombie.State)
                stream.SetLength(0)
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End Using
        Dim manager As clsLicenceManager = StartedManager()

        ' Only the token whose last poll is an hour old is expected to go; "live" stays.
        manager.FlushZombies(PRODUCT)

        store.OpenStore(StorePath)
        Assert.Equal({"live"}, store.GetAllLicenceTokenNames(PRODUCT).Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub ChangeLicenceStoreCreatesTheNamedStore()
        NewStore().Commit()
        Dim manager As clsLicenceManager = StartedManager()
        ' The new store is named "Installed" plus the settings' licence file extension, in the
        ' same folder, and holds no licences.
        Assert.True(manager.ChangeLicenceStore("Installed"))
        Dim created As String = Path.Combine(Folder, "Installed." & New clsLicenceManagerSettings().LicenceFileExtension)
        Assert.True(File.Exists(created))
        Assert.Equal(0, manager.GetAllLicenceNames().Count)
    End Sub

    <Fact>
    Public Sub StatusAndStartupTextDescribeTheStoredLicence()
        Dim expiry As Date = Today.AddDays(-60)
        StoreLicence(TestLicence(expiry, Now))
        Dim manager As clsLicenceManager = StartedManager()
        Assert.Equal("Your subscription has expired.", manager.GetLicenceStatus(PRODUCT))
        ' Today has no time part, so CStr gives only the date, in the en-GB form the base class
        ' sets.
        Assert.Equal("3 network seat(s) - licence expires " & CStr(expiry), manager.GetLicenceInfoForStartup(PRODUCT))
        Assert.Contains("ExpiryDate=""" & expiry.ToString("dd/MM/yyyy") & """", manager.GetLicenceDetailsAsString(PRODUCT))
    End Sub

    <Fact>
    Public Sub LicenceDetailsAreRefusedForAProductWithNoLicence()
        StoreLicence(TestLicence(Today.AddDays(365), Now))
        Dim manager As clsLicenceManager = StartedManager()
        Using closer As New DialogCloser()
            ' The store holds only a ContractAdministrator licence, so a Scheduler product gets
            ' Nothing; with these arguments no dialog is expected.
            Assert.Null(manager.GetLicenceDetails("SchedulerStandard", True, True))
            Assert.Empty(closer.Shown)
        End Using
    End Sub
End Class
