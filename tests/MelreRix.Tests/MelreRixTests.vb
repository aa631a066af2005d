Imports System.IO
Imports Microsoft.Win32
Imports MelreRix
Imports MelreRix.modPublicValues
Imports Xunit

Public Class MelreRixTests
    Implements IDisposable

    ''' <summary>
    ''' This path is unique per instance, and xUnit makes one instance per test.
    ''' </summary>
    Private ReadOnly m_strTemp As String = Path.Combine(Path.GetTempPath(), "MelreRixTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_strTemp)
        ' Tests change the shared ApplicationType, so each one starts from the building product.
        ApplicationType = ProductType.QUAVOVEXBuilding
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' MAPI_OUTBOX is process-wide and the crash report test sets it, so it is cleared after
        ' every test.
        Environment.SetEnvironmentVariable("MAPI_OUTBOX", Nothing)
        Directory.Delete(m_strTemp, True)
    End Sub

    <Fact>
    Public Sub MessageBox_ReturnsChosenButtonAndDontShowAgain()
        ' There is one link, so only one of the box's two link labels should show.
        Dim arrLinks() As sttLinkInfo = {New sttLinkInfo("Read more", "http://127.0.0.1/help", LinkTypes.Url)}
        Dim bDontShow As Boolean = False
        ' Starting at -1 makes the assertion fail if the handler never saw the box.
        Dim intLinksShown As Integer = -1
        Dim objResult As DialogResult

        ' The handler counts the visible link labels, ticks the checkbox and presses btnNoCancel.
        ' For the YesNo style that button gives No, and the ticked box comes back through
        ' bDontShow.
        WhileShowing(Function(f)
                         If Not TypeOf f Is frmQUAVOVEXMsgBox Then Return False
                         intLinksShown = {"LinkLabel1", "LinkLabel2"}.Count(Function(n) Find(Of LinkLabel)(f, n).Visible)
                         Find(Of CheckBox)(f, "chkDontShowAgain").Checked = True
                         Find(Of Button)(f, "btnNoCancel").PerformClick()
                         Return True
                     End Function,
                     Sub() objResult = QUAVOVEXMsgBox("Save the changes?", MsgBoxStyle.YesNo, "", "", arrLinks, True, bDontShow))

        Assert.Equal(DialogResult.No, objResult)
        Assert.True(bDontShow)
        Assert.Equal(1, intLinksShown)

        ' The box sizes itself: extra text and links make it taller than the plain message.
        Dim intPlain As Integer = New frmQUAVOVEXMsgBox("Saved.").Height
        ' The second box adds a title, extra text and the link to the same message, and its height
        ' is compared with the plain box.
        Dim intFull As Integer = New frmQUAVOVEXMsgBox("Saved.", MsgBoxStyle.OkOnly, "T", "More about saving.", arrLinks, True).Height
        Assert.True(intFull > intPlain)
    End Sub

    <Fact>
    Public Sub RevisionMessageBox_SplitsHeadingAndReportsCustomButtons()
        ' The first line of the message becomes the heading, and Update and Continue are custom
        ' button texts.
        Dim dlg As New frmQUAVOVEXMsgBoxRevision("Sections without revisions" & vbNewLine & "A10 Project" & vbNewLine & "B20 Tender",
                                                 MsgBoxStyle.YesNoCancel, "T", "Click Update or Continue.", Nothing,
                                                 False, False, "", "Update", "Continue", True)
        ' Show, not ShowDialog, lets the test keep running, so no timer is needed here.
        dlg.Show()
        Assert.Equal("Sections without revisions", Find(Of Label)(dlg, "lblHeading").Text)
        Assert.Equal("Continue", Find(Of Button)(dlg, "btnNoCancel").Text)
        ' Clicking the Continue button gives No through QUAVOVEXDialogResult, the form's own
        ' result property.
        Find(Of Button)(dlg, "btnNoCancel").PerformClick()
        Assert.Equal(DialogResult.No, dlg.QUAVOVEXDialogResult)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub ProgressBar_ShowsProgressAndCancels()
        ' With Maximum 4 the value is set to 2. CurrentProgressBar points at the shown form and is
        ' Nothing again after Close.
        Dim frm As New frmProgressBar()
        frm.CancelButtonVisible = True
        frm.GetProgressBarUc.Maximum = 4
        frm.Show()
        frm.SetPBValue(2)
        Assert.Same(frm, frmProgressBar.CurrentProgressBar)
        Assert.Equal(2, frm.GetProgressBarUc.Value)
        Assert.False(frm.CancelOperation)
        ' Pressing cancel turns CancelOperation from False to True while the form stays open.
        frm.GetCancelButton.PerformClick()
        Assert.True(frm.CancelOperation)
        frm.Close()
        Assert.Null(frmProgressBar.CurrentProgressBar)
    End Sub

    <Fact>
    Public Sub ProductAndFileLookups_FollowTheCurrentProduct()
        ' Under the landscape product, names and extensions follow that product, while
        ' GetFileExtPrelim takes its product as an argument.
        ApplicationType = ProductType.QUAVOVEXLandscape
        Assert.Equal("QUAVOVEX Landscape", GetProductName())
        Assert.Equal(".lspec", GetFileExtSpec())
        Assert.Equal(".prlm", GetFileExtPrelim(ProductType.Building))
        ' Only the last extension of a.b.lnbsspec counts, and the match ignores case, as job.PRLM
        ' shows.
        Assert.Equal(QUAVOVEXFileType.SpecLibrary, GetFileType("c:\lib\a.b.lnbsspec"))
        Assert.Equal(QUAVOVEXFileType.Prelim, GetFileType("job.PRLM"))
        Assert.True(IsSpec("job.lspec"))
        Assert.Equal("NBSLANWS.lnbsspec", SearchLibraryName(SearchLibraryFiles.QUAVOVEXLandscape))
        ' The extension is given without its dot.
        Assert.Equal("QUAVOVEX Engineering Services", GetProductNameThatOpensDocumentsWithExtension("esspec"))
    End Sub

    <Fact>
    Public Sub FolderPaths_AreMadeUnderMyDocumentsPerProduct()
        ' Reading GlobalSpecPath creates the product's folders under My Documents.
        ApplicationType = ProductType.QUAVOVEXEngServices
        Dim strRoot As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Engineering Services")
        Dim bExisted As Boolean = Directory.Exists(strRoot)
        Try
            Dim strSpecs As String = GlobalSpecPath
            Assert.EndsWith("\Engineering Services\Specifications\", strSpecs)
            Assert.True(Directory.Exists(strSpecs))
            Assert.True(Directory.Exists(GlobalPrelimsPath))
        Finally
            ' Only a folder this test created is removed, so a folder the user already had is left
            ' alone.
            If Not bExisted AndAlso Directory.Exists(strRoot) Then Directory.Delete(strRoot, True)
        End Try
    End Sub

    <Fact>
    Public Sub TextValidation_ChecksEveryLine()
        ' Each line is checked on its own: CRLF-separated text passes, and one bad character on
        ' the second line fails the whole text.
        Assert.True(TextIsValid("Walls" & vbCrLf & "Cost £5"))
        Assert.False(TextIsValid("Walls" & vbCrLf & "Cost ≈ £5"))
        Dim strText As String = "Walls" & vbCrLf & "Cost ≈ £5"
        ' With both flags True the call passes and strips the bad character in place through the
        ' ByRef argument. Removing ≈ from "Cost ≈ £5" leaves both spaces, giving "Cost  £5".
        Assert.True(TextIsValid(strText, True, True))
        Assert.Equal("Walls" & vbCrLf & "Cost  £5", strText)
    End Sub

    <Fact>
    Public Sub TextAndTitleValidation()
        Assert.True(TextIsValid("Clause 10: Walls (external) £5"))
        ' A lone LF fails where CRLF passed, and an empty string is invalid.
        Assert.False(TextIsValid("Line one" & vbLf & "line two"))
        Assert.False(TextIsValid(""))
        Assert.True(IsDocumentTitleValid("Tender issue 2"))
        ' A title with a slash, or one of only spaces, is rejected.
        Assert.False(IsDocumentTitleValid("Tender/issue"))
        Assert.False(IsDocumentTitleValid("   "))
    End Sub

    <Fact>
    Public Sub AdminOptions_ReadAndSaveWithEncryptedPasswords()
        Dim strFile As String = Path.Combine(m_strTemp, "admin.xml")
        ' DisableTheBrowseTab set to True in the file reads back as ActivatedTrue.
        File.WriteAllText(strFile, "<AdminOptions><Options><DisableTheBrowseTab>True</DisableTheBrowseTab></Options><FilePaths><DefaultSpecLocation>c:\specs</DefaultSpecLocation></FilePaths></AdminOptions>")

        Dim objAdmin As New clsAdminOptions(strFile)
        Assert.True(objAdmin.IsInited)
        Assert.Equal(clsAdminOptions.ActivatedStatus.ActivatedTrue, objAdmin.DisableTheBrowseTab)
        Assert.Equal("c:\specs", objAdmin.DefaultSpecLocation)
        objAdmin.ProxyAddress = "127.0.0.1"
        objAdmin.CIS_Password = "s3cret-pass"
        objAdmin.Save()

        ' The saved file must not hold the plain password, yet a fresh reader gets it back
        ' unchanged.
        Assert.DoesNotContain("s3cret-pass", File.ReadAllText(strFile))
        Dim objReread As New clsAdminOptions(strFile)
        Assert.Equal("127.0.0.1", objReread.ProxyAddress)
        Assert.Equal("s3cret-pass", objReread.CIS_Password)
    End Sub

    <Fact>
    Public Sub CISSettings_WriteAndReadBackWithEncryptedPasswords()
        ApplicationType = ProductType.QUAVOVEXBuilding
        ' This points at a file that does not exist, so no admin lock overrides the user's values.
        AdminXmlFileLocation = Path.Combine(m_strTemp, "none.xml")
        Dim strKey As String = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\" & ServiceLevelName
        Try
            Dim objSettings As New clsCISOnlineSettings(False)
            objSettings.CIS_Username = "cisuser"
            objSettings.CIS_Password = "cis-password"
            objSettings.BRegs_Username = "bruser"
            objSettings.BRegs_Password = "bregs-password"
            objSettings.CIS_ProductCode = "cisuk"
            objSettings.WriteSettingsToRegistry()

            ' The value stored under Options differs from the plain password.
            Dim strStored As String = CStr(Registry.CurrentUser.OpenSubKey(strKey & "\Options").GetValue("CISPassword"))
            Assert.NotEqual("cis-password", strStored)

            ' Every value read through the shared instance matches what was written, including
            ' both passwords.
            Dim objRead As clsCISOnlineSettings = clsCISOnlineSettings.GetSharedInstance(True)
            Assert.Equal("cisuser", objRead.CIS_Username)
            Assert.Equal("cis-password", objRead.CIS_Password)
            Assert.Equal("bregs-password", objRead.BRegs_Password)
            Assert.Equal("cisuk", objRead.CIS_ProductCode)
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(strKey, False)
        End Try
    End Sub

    <Fact>
    Public Sub ContactInfo_ReadsTheLibraryFile()
        ' Address lines are joined with CRLF. The file holds no web address, so WebUrl comes from
        ' the class itself.
        File.WriteAllText(Path.Combine(m_strTemp, "contactInfo.nbslib"),
                          "<contact><address><line>Unit 1</line><line>Testtown</line></address><tel>0100 000</tel><email>help@test.example</email></contact>")
        ' The location is given with a trailing separator, and the file written directly under
        ' m_strTemp is the one that is read.
        LibraryLocation = m_strTemp & Path.DirectorySeparatorChar
        Dim objInfo As New clsContactInfo()
        Assert.Equal("Unit 1" & vbCrLf & "Testtown", objInfo.Address)
        Assert.Equal("0100 000", objInfo.Telephone)
        Assert.Equal("help@test.example", objInfo.Email)
        Assert.Equal("www.company.example", objInfo.WebUrl)
    End Sub

    <Fact>
    Public Sub TraceLog_RegistersWritesAndUnregisters()
        LibraryLocation = m_strTemp & Path.DirectorySeparatorChar
        ' Only messages written between register and unregister reach the log. The log goes to a
        ' Log folder under LibraryLocation, and here a single file is expected.
        modTraceLog.RegisterTraceListener()
        modTraceLog.WriteTraceMessage(modTraceLog.TraceLevel.Warning, "disk nearly full", "Tests.Run")
        modTraceLog.UnregisterTraceListener()
        modTraceLog.WriteTraceMessage(modTraceLog.TraceLevel.Warning, "after unregister")

        Dim arrLogs() As String = Directory.GetFiles(Path.Combine(m_strTemp, "Log"), "TraceLog_*.log")
        Assert.Single(arrLogs)
        Dim strLog As String = File.ReadAllText(arrLogs(0))
        Assert.Contains("Trace log initialised", strLog)
        ' The source is written with () and a tab, then the level and the message follow,
        ' separated by tabs.
        Assert.Contains("Tests.Run()" & vbTab, strLog)
        Assert.Contains(vbTab & "Warning" & vbTab & "disk nearly full", strLog)
        Assert.DoesNotContain("after unregister", strLog)
    End Sub

    <Fact>
    Public Sub TraceLog_RegistersAgainAfterUnregistering()
        LibraryLocation = m_strTemp & Path.DirectorySeparatorChar
        modTraceLog.RegisterTraceListener()
        modTraceLog.UnregisterTraceListener()
        modTraceLog.RegisterTraceListener()
        modTraceLog.WriteTraceMessage(modTraceLog.TraceLevel.Warning, "second session", "Tests.Run")
        modTraceLog.UnregisterTraceListener()

        ' All log files are read together, so the check holds whether the second registration
        ' reuses the file or opens a new one.
        Dim strLogs As String = String.Concat(Directory.GetFiles(Path.Combine(m_strTemp, "Log"), "TraceLog_*.log").Select(AddressOf File.ReadAllText))
        Assert.Contains("second session", strLogs)
    End Sub

    <Fact>
    Public Sub CrashReport_BuildsViewsAndSendsByMail()
        Dim strOutbox As String = Path.Combine(m_strTemp, "outbox")
        Environment.SetEnvironmentVariable("MAPI_OUTBOX", strOutbox)
        ' Error number 512 with an inner IOException, and both are expected in the report.
        Dim objError As New clsSpecifierException(512, "Clause could not be saved", New IOException("disk full"))
        ' 77 appears as U77 in the report file name and in the mail subject. The dictionary
        ' entries are written as "key: value" lines.
        Dim frm As New frmCrashReport(objError, "77", New Dictionary(Of String, String) From {{"Document", "job.spec"}})
        frm.Show()

        ' View the report: it is written to the temp folder and handed to the shell.
        Dim lnk As LinkLabel = Find(Of LinkLabel)(frm, "llViewData")
        ' OnLinkClicked is protected, so reflection raises LinkClicked as a user's click would,
        ' and any message box shown meanwhile is closed.
        WhileShowing(AddressOf CloseMessageBoxes,
                     Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                               .Invoke(lnk, {New LinkLabelLinkClickedEventArgs(lnk.Links(0))}))
        ' The report goes to the shared temp folder, so Single fails if an older report is still
        ' there. That is why the file is deleted at the end.
        Dim strReportFile As String = Directory.GetFiles(Path.GetTempPath(), "QUAVOVEX_Building_U77_error_report_*.txt").Single()
        Dim strReport As String = File.ReadAllText(strReportFile)
        Assert.StartsWith("Error Number: 512", strReport)
        Assert.Contains("Clause could not be saved", strReport)
        Assert.Contains("Inner Exception", strReport)
        Assert.Contains("Document: job.spec", strReport)

        ' Send sets DialogResult to OK and writes the message as a text file into the MAPI_OUTBOX
        ' folder, with the report written above as its attachment.
        Find(Of Button)(frm, "btnSend").PerformClick()
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        Dim strMessage As String = File.ReadAllText(Directory.GetFiles(strOutbox, "*.txt").Single())
        Assert.Contains("To: crash-reports@support.example", strMessage)
        Assert.Contains("Subject: QUAVOVEX Building U77 error report", strMessage)
        Assert.Contains("Attachment: " & strReportFile, strMessage)
        frm.Close()
        File.Delete(strReportFile)
    End Sub

End Class
