Imports System.IO
Imports Xunit
Imports LicenceManager_dotnet

Public Class LicenceWizardTests
    Inherits StoreTestBase

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    ' New licence: page 1 "New", page 2 the store location, then page 3 shows the request code
    ' for the volume that will hold the store and refuses an unlock code with a wrong checksum.
    <Fact>
    Public Sub NewLicenceShowsTheRequestCodeAndRefusesABadUnlockCode()
        Dim settings As New clsLicenceManagerSettings
        Using wizard As New frmLicenceWizard()
            wizard.LicenceManagerSettingsCopy = settings
            wizard.FirstNewLic = True
            Using closer As New DialogCloser(wizard)
                wizard.Show()
                Find(Of Button)(wizard, "NextButton").PerformClick()
                settings.LicenceFileDrive = Path.GetDirectoryName(Folder)
                settings.LicenceFileDirectory = Path.GetFileName(Folder)
                settings.LicenceFileName = FILE_NAME
                Find(Of Button)(wizard, "NextButton").PerformClick()

                Dim serial As String = settings.ReturnHostComputerId(StorePath)
                Dim utils As New clsLicenceUtils
                Assert.Equal(Left(serial, 4) & "-" & Mid(serial, 5, 4) & "-" & Hex(utils.GenerateChecksum(serial)), wizard.RequestCode)
                Assert.Equal(wizard.RequestCode, Find(Of TextBox)(wizard, "txtLicCode").Text)

                Dim body As String = "12345678ABCDE"
                Dim wrong As String = If(Hex(utils.GenerateChecksum(body)) = "0", "1", "0")
                Find(Of TextBox)(wizard, "txtUnlockCode").Text = "1234-5678-ABCDE" & wrong
                Find(Of Button)(wizard, "cmdUnlock").PerformClick()
                ' The checksum alone refuses it: no other message (such as the clock check) came first.
                Assert.Contains("not correct", Assert.Single(closer.Shown))
                Assert.False(wizard.CompareChecksum(body & wrong))
                Assert.False(Find(Of Button)(wizard, "FinishButton").Enabled)
                Find(Of Button)(wizard, "FinishButton").PerformClick()
                Assert.Null(wizard.Licence)
                Assert.NotEqual(DialogResult.OK, wizard.DialogResult)
            End Using
        End Using
    End Sub

End Class
