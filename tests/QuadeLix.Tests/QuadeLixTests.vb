Imports System.IO
Imports System.Net
Imports Microsoft.Win32
Imports QuadeLix
Imports Xunit

Public Class UpdateCheckTests

    <Fact>
    Public Sub SynchronousCheck_ReadsTheProductFromTheServer()
        ' Each check runs inside a Using block, so the fixture is disposed when its block ends,
        ' even when an assert fails.
        Using New UpdateServerFixture()
            Dim objUpdates As New clsNBSOnlineUpdates(False, "NorroVio", "ABC")
            ' The synchronous constructor has already read all fields when it returns, so they are
            ' asserted straight away.
            Assert.Equal("99.0.0.0", objUpdates.CurrentVersionNo)
            Assert.Equal("98.0", objUpdates.RequiredVersion)
            Assert.Equal("http://updates.example/n.msi", objUpdates.UpdateURL)
            Assert.Equal("http://updates.example/n.htm", objUpdates.InfoURL)
            Assert.Equal("3.1", objUpdates.Data_RequiredVersion)
            Assert.Equal("42", objUpdates.Data_DataNumber)
            ' SoftwareUpdateAvailable is a number, so it is converted to enUpdate before being
            ' compared with Available.
            Assert.Equal(clsQUAVOVEXOnlineUpdates.enUpdate.Available, CType(objUpdates.SoftwareUpdateAvailable, clsQUAVOVEXOnlineUpdates.enUpdate))
        End Using
        ' A product the server lists without a required version is still compared by its version.
        Using New UpdateServerFixture("<Versions><Product><ID>CostTracking</ID><Version>99.0.0.0</Version><URLDownload/><URLInfo/></Product></Versions>")
            ' The listing has no required-version element and empty URLs, yet the result is 1, so
            ' the comparison still uses the version.
            Assert.Equal(1, New clsQUAVOVEXOnlineUpdates(False, "CostTracking").SoftwareUpdateAvailable)
        End Using
    End Sub

    <Fact>
    Public Sub AsynchronousCheck_RaisesCompletedWithTheResult()
        Using New UpdateServerFixture()
            Dim blnDone As Boolean = False
            ' True starts the check in the background. WaitFor polls until GetVersionsCompleted
            ' has run, and the fields are read only after that.
            Dim objUpdates As New clsQUAVOVEXOnlineUpdates(True, "PrisaNex")
            AddHandler objUpdates.GetVersionsCompleted, Sub() blnDone = True
            Assert.True(WaitFor(Function() blnDone))
            Assert.Equal("0.0.0.1", objUpdates.CurrentVersionNo)
            Assert.Equal(0, objUpdates.SoftwareUpdateAvailable)
        End Using
    End Sub

    <Fact>
    Public Sub NoServer_LeavesTheUpdateUnknown()
        ' Nothing listens on port 1 of the loopback address, so the connection fails at once. The
        ' result is "" for the version and -1 for SoftwareUpdateAvailable.
        UpdateServerFixture.PointClientAt("http://127.0.0.1:1/VersionInfo.asmx")
        Dim objUpdates As New clsQUAVOVEXOnlineUpdates(False, "NorroVio")
        Assert.Equal("", objUpdates.CurrentVersionNo)
        Assert.Equal(-1, objUpdates.SoftwareUpdateAvailable)
    End Sub

End Class

Public Class AboutBoxTests

    Private Shared Function ShowAbout(ByVal strProduct As String) As Form
        ' The form is shown modeless so the test can read its controls; callers dispose it through
        ' Using.
        Dim frm As New frmAbout(strProduct, "1.2")
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub CostTracking_ShowsItsNameAndTheUpdateLink()
        Using New UpdateServerFixture()
            Using frm As Form = ShowAbout("Cost Tracking")
                Dim link As LinkLabel = Ctl(Of LinkLabel)(frm, "linkUpdateAvailable")
                ' The update link becomes visible only after the check completes, so the test
                ' polls before reading its text.
                Assert.True(WaitFor(Function() link.Visible))
                Assert.Equal("Update available for QUAVOVEX Tools", link.Text)
                Assert.False(Ctl(Of Label)(frm, "lblNoUpdate").Visible)
                ' The product name passed to frmAbout appears in the caption, in the product label
                ' with the version, and in the thank-you text.
                Assert.Equal("About Cost Tracking - an QUAVOVEX Tool", frm.Text)
                Assert.Equal("Cost Tracking - 1.2", Ctl(Of Label)(frm, "lblProduct").Text)
                Assert.Contains("Thank you for using Cost Tracking,", Ctl(Of Label)(frm, "lblText").Text)
                Assert.NotNull(Ctl(Of PictureBox)(frm, "pbImage").Image)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Viewer_WithNoServer_SaysUpdateInformationIsNotAvailable()
        UpdateServerFixture.PointClientAt("http://127.0.0.1:1/VersionInfo.asmx")
        Using frm As Form = ShowAbout("Viewer")
            Dim lbl As Label = Ctl(Of Label)(frm, "lblNoUpdate")
            ' With no server the label gets the not-available text; again the test waits for it.
            Assert.True(WaitFor(Function() lbl.Text = "Update information not available"))
            Assert.False(Ctl(Of LinkLabel)(frm, "linkUpdateAvailable").Visible)
        End Using
    End Sub

End Class

Public Class CrashReportTests

    Private Shared Function NewReport() As frmCrashReport
        Dim ex As Exception
        Try
            ' The exception is thrown and caught, so it has a stack trace and an inner exception
            ' for the report.
            Throw New InvalidOperationException("outer failure", New IOException("inner failure"))
        Catch e As Exception
            ex = e
        End Try
        Return New frmCrashReport(ex, "1.0", "Annotator")
    End Function

    <Fact>
    Public Sub ViewTheReport_WritesItAsTextWithTheExceptionsAndProduct()
        Using frm As frmCrashReport = NewReport()
            ' The start time is moved back one second to allow for coarse file timestamps. The
            ' filter then keeps only the report written by this call.
            Dim datStart As Date = Now.AddSeconds(-1)
            ' Where no program opens .txt files (as under Mono here), the viewer's failure shows a box.
            CloseMessageBoxes(Sub() CallPrivate(frm, "llViewData_LinkClicked", Nothing, Nothing))
            Dim strFile As String = Directory.GetFiles(Path.GetTempPath(), "Annotator_*_error_report_*.txt").
                Where(Function(f) File.GetLastWriteTime(f) >= datStart).Single()
            ' Line endings are made uniform, so the asserted headings match on every platform.
            Dim strText As String = File.ReadAllText(strFile).Replace(vbCrLf, vbLf)
            File.Delete(strFile)
            Assert.Contains("Exception" & vbLf & "=========" & vbLf & "outer failure", strText)
            Assert.Contains("Inner Exception" & vbLf & "===============" & vbLf & "inner failure", strText)
            Assert.Contains("Product Name: Annotator", strText)
            Assert.Contains("OS Information", strText)
            ' The sentence is exactly 55 characters long. Any text the label has after it is
            ' ignored.
            Assert.Equal("Annotator has encountered a problem and needs to close.", frm.Controls.Find("lblTitle", True)(0).Text.Substring(0, 55))
        End Using
    End Sub

    <Fact>
    Public Sub Send_MailsTheReportAsAnAttachment()
        ' The outbox folder is unique per run. Its path goes into MAPI_OUTBOX, which the Finally
        ' clears along with the folder.
        Dim strOutbox As String = Path.Combine(Path.GetTempPath(), "QuadeLixOutbox" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("MAPI_OUTBOX", strOutbox)
        Try
            Using frm As frmCrashReport = NewReport()
                Dim lstBoxes = CloseMessageBoxes(Sub() CallPrivate(frm, "btnSend_Click", Nothing, EventArgs.Empty))
                ' A successful send shows no message box and leaves the form's DialogResult at OK.
                Assert.Empty(lstBoxes)
                Assert.Equal(DialogResult.OK, frm.DialogResult)
                ' Only one outbox file begins with "To:"; it is the message, and any other .txt
                ' file is left out.
                Dim strMessage As String = File.ReadAllText(Directory.GetFiles(strOutbox, "*.txt").Single(Function(f) File.ReadAllText(f).StartsWith("To:")))
                Assert.Contains("To: error.reports@vendor.example", strMessage)
                Assert.Contains("error report", strMessage)
                Assert.Contains("_error_report_", strMessage)
            End Using
        Finally
            Environment.SetEnvironmentVariable("MAPI_OUTBOX", Nothing)
            If Directory.Exists(strOutbox) Then Directory.Delete(strOutbox, True)
        End Try
    End Sub

End Class

Public Class ProxyTests

    Private Shared Sub ClearProxyRegistry()
        ' False keeps DeleteSubKeyTree from throwing when the key is absent. Clearing
        ' ProxyInformation makes the next read rebuild it.
        Registry.CurrentUser.DeleteSubKeyTree(clsRegistry.REGLOC_SETTINGS, False)
        ProxySettings.ProxyInformation = Nothing
    End Sub

    <Fact>
    Public Sub ProcessProxy_IsBuiltFromTheRegistryWithDomainCredentials()
        Try
            clsRegistry.ProxyHostname = "proxy.test"
            clsRegistry.ProxyPort = 3128
            ' The "DOM\bob" name is split at the backslash into the credential's domain and user
            ' name.
            clsRegistry.ProxyUsername = "DOM\bob"
            clsRegistry.ProxyPass = "s3cret-pw"
            ' Clearing the cached proxy makes the next read build it from the registry values just
            ' set.
            ProxySettings.ProxyInformation = Nothing
            Dim objProxy As WebProxy = CType(ProxySettings.ProxyInformation, WebProxy)
            Assert.Equal(New Uri("http://proxy.test:3128/"), objProxy.Address)
            Dim objCred As NetworkCredential = CType(objProxy.Credentials, NetworkCredential)
            Assert.Equal("bob", objCred.UserName)
            Assert.Equal("DOM", objCred.Domain)
            Assert.Equal("s3cret-pw", objCred.Password)
            ' A second read returns the same cached instance.
            Assert.Same(objProxy, ProxySettings.ProxyInformation)
        Finally
            ClearProxyRegistry()
        End Try
    End Sub

    <Fact>
    Public Sub ProxySettingsControl_SavesAndLoadsBasicAuthentication()
        Try
            Using uc As New ucProxySettings
                Ctl(Of CheckBox)(uc, "chkUseProxy").Checked = True
                Ctl(Of TextBox)(uc, "txtAddress").Text = "proxy.test"
                Ctl(Of TextBox)(uc, "txtPort").Text = "8080"
                Ctl(Of RadioButton)(uc, "rbBasicAuth").Checked = True
                Ctl(Of TextBox)(uc, "txtUsername").Text = "alice"
                Ctl(Of TextBox)(uc, "txtPassword").Text = "password1"
                Ctl(Of TextBox)(uc, "txtPassword2").Text = "password2"
                ' Mismatched passwords make the save fail.
                Assert.False(uc.SaveProxySettings())
                Ctl(Of TextBox)(uc, "txtPassword2").Text = "password1"
                Ctl(Of TextBox)(uc, "txtPort").Text = "80a"
                ' With the passwords matching, the non-numeric port "80a" still makes the save
                ' fail. Only the last attempt, with both fixed, succeeds.
                Assert.False(uc.SaveProxySettings())
                Ctl(Of TextBox)(uc, "txtPort").Text = "8080"
                Assert.True(uc.SaveProxySettings())
            End Using
            ' The registry value is not the typed password as stored text.
            Assert.NotEqual("password1", Registry.CurrentUser.OpenSubKey(clsRegistry.REGLOC_SETTINGS).GetValue(clsRegistry.REGNAME_PROXY_PASS))
            Using uc As New ucProxySettings
                ' A new control loads from the registry, so every value checked here came through
                ' the saved settings.
                uc.LoadSettings()
                Assert.True(Ctl(Of CheckBox)(uc, "chkUseProxy").Checked)
                Assert.Equal("proxy.test", Ctl(Of TextBox)(uc, "txtAddress").Text)
                Assert.Equal("8080", Ctl(Of TextBox)(uc, "txtPort").Text)
                Assert.True(Ctl(Of RadioButton)(uc, "rbBasicAuth").Checked)
                Assert.Equal("alice", Ctl(Of TextBox)(uc, "txtUsername").Text)
                Assert.Equal("password1", Ctl(Of TextBox)(uc, "txtPassword2").Text)
            End Using
        Finally
            ClearProxyRegistry()
        End Try
    End Sub

    <Fact>
    Public Sub TestConnection_ReachesTheUpdateServiceOrSaysItCannot()
        Using frm As New Form, uc As New ucProxySettings
            frm.Controls.Add(uc)
            ' PerformClick only raises Click when the button can be selected, which needs it on a
            ' shown form.
            frm.Show()
            Dim btn As Button = Ctl(Of Button)(uc, "btnTest")
            Using New UpdateServerFixture()
                Dim lstOk = CloseMessageBoxes(Sub() btn.PerformClick())
                ' A reachable service gives exactly one box, and its caption is not the one used
                ' for failure.
                Assert.Equal(1, lstOk.Count)
                Assert.NotEqual("QUAVOVEX Perspective", lstOk(0))
            End Using
            UpdateServerFixture.PointClientAt("http://127.0.0.1:1/VersionInfo.asmx")
            Dim lstFail = CloseMessageBoxes(Sub() btn.PerformClick())
            ' With nothing listening, the click shows one box with that caption. The button text
            ' afterwards is back to "Test Connection".
            Assert.Equal({"QUAVOVEX Perspective"}, lstFail)
            Assert.Equal("Test Connection", btn.Text)
        End Using
    End Sub

End Class

Public Class ResourceTests

    ' Help Topics asks for resPath with no name: the program's help file in its Resources folder.
    <Fact>
    Public Sub HelpPath_IsTheHelpFileNamedAfterTheProgram()
        Dim strHelp As String = Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".chm"
        ' An empty name with resPath yields the program's executable name with ".chm", in the
        ' folder QUAVOVEXSystemPath returns.
        Assert.Equal(Path.Combine(modMakeResource.QUAVOVEXSystemPath(), strHelp), modMakeResource.MakeResource(modMakeResource.enResType.resPath, ""))
    End Sub

End Class

Public Class LicenceTests

    <Fact>
    Public Sub LicenceChecks_RefuseWithNoLicence()
        ' With no licence present, both the general check and the check for a single file return
        ' False.
        Assert.False(QUAVOVEXLicensingWrapper.CheckForLicence(True))
        Assert.False(NBSLicensingWrapper.CheckForLicenceForSpecificFile(Path.Combine(Path.GetTempPath(), "job.spec"), Nothing, False))
    End Sub

End Class
