Imports System.IO
Imports Microsoft.Win32
Imports MelreRix
Imports MelreRix.modPublicValues
Imports Xunit

''' <summary>
''' The rules and error paths the jobs rest on.
''' </summary>
Public Class MelreRixRuleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own temp folder, and
    ''' Dispose removes it.
    ''' </summary>
    Private ReadOnly m_strTemp As String = Path.Combine(Path.GetTempPath(), "MelreRixRules_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_strTemp)
        ' ApplicationType is shared state that some tests change, so every test starts from the
        ' building product.
        ApplicationType = ProductType.QUAVOVEXBuilding
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strTemp, True)
    End Sub

    <Fact>
    Public Sub MessageBox_ClosedWithoutAButton_IsCancelAndKeepsDontShow()
        Dim bDontShow As Boolean = False
        ' It starts at Yes so that the assertion proves the call wrote Cancel.
        Dim objResult As DialogResult = DialogResult.Yes
        ' The box is closed with Close, not with a button. The result is Cancel and the ticked
        ' checkbox is not reported, so bDontShow stays False.
        WhileShowing(Function(f)
                         If Not TypeOf f Is frmQUAVOVEXMsgBox Then Return False
                         Find(Of CheckBox)(f, "chkDontShowAgain").Checked = True
                         f.Close()
                         Return True
                     End Function,
                     Sub() objResult = QUAVOVEXMsgBox("Delete?", MsgBoxStyle.YesNoCancel, "", "", Nothing, True, bDontShow))
        Assert.Equal(DialogResult.Cancel, objResult)
        Assert.False(bDontShow)
    End Sub

    <Fact>
    Public Sub AdminOptions_MissingFile_ReadsEmptyAndSavesNothing()
        Dim strFile As String = Path.Combine(m_strTemp, "missing.xml")
        ' A missing file leaves the object uninitialised, with an error message and defaults: an
        ' empty location and ActivatedNotSet. Save then writes no file.
        Dim objAdmin As New clsAdminOptions(strFile)
        Assert.False(objAdmin.IsInited)
        Assert.NotEmpty(objAdmin.ErrorMessage)
        Assert.Equal("", objAdmin.DefaultSpecLocation)
        Assert.Equal(clsAdminOptions.ActivatedStatus.ActivatedNotSet, objAdmin.DisableTheBrowseTab)
        objAdmin.DefaultSpecLocation = "c:\specs"
        objAdmin.Save()
        Assert.False(File.Exists(strFile))
    End Sub

    <Fact>
    Public Sub CISSettings_AdminLockOverridesTheUsersOwn()
        Dim strAdmin As String = Path.Combine(m_strTemp, "admin.xml")
        ' Empty Options and FilePaths sections are enough for the object to load and save.
        File.WriteAllText(strAdmin, "<AdminOptions><Options/><FilePaths/></AdminOptions>")
        Dim objAdmin As New clsAdminOptions(strAdmin)
        objAdmin.CIS_Lock = "True"
        objAdmin.CIS_Username = "office"
        objAdmin.CIS_Password = "office-password"
        objAdmin.Save()
        ' AdminXmlFileLocation is shared, so it is set back to Nothing in Finally to stop other
        ' tests reading this file.
        AdminXmlFileLocation = strAdmin

        ' The key depends on ServiceLevelName. DeleteSubKeyTree with False does not throw when the
        ' key is missing.
        Dim strKey As String = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\" & ServiceLevelName
        Try
            Dim objOwn As New clsCISOnlineSettings(False)
            objOwn.CIS_Username = "mine"
            objOwn.BRegs_Username = "mine-too"
            objOwn.CIS_Password = "my-password"
            objOwn.BRegs_Password = "my-password"
            objOwn.WriteSettingsToRegistry()

            ' With the CIS admin lock on, the CIS username and password come from the admin file.
            ' The building regulations values are not locked, so they stay the user's own.
            Dim objRead As clsCISOnlineSettings = clsCISOnlineSettings.GetSharedInstance(True)
            Assert.True(objRead.CIS_Admin_Lock)
            Assert.Equal("office", objRead.CIS_Username)
            Assert.Equal("office-password", objRead.CIS_Password)
            Assert.False(objRead.Building_Regualtions_Admin_Lock)
            Assert.Equal("mine-too", objRead.BRegs_Username)
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(strKey, False)
            AdminXmlFileLocation = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub FileType_LandscapeAlsoOpensBuildingFiles()
        ' The landscape product also opens .spec files. The engineering services product does not,
        ' and a name without an extension is Unspecified.
        ApplicationType = ProductType.QUAVOVEXLandscape
        Assert.Equal(QUAVOVEXFileType.Spec, GetFileType("job.spec"))
        ApplicationType = ProductType.QUAVOVEXEngServices
        Assert.Equal(QUAVOVEXFileType.Unspecified, GetFileType("job.spec"))
        Assert.Equal(QUAVOVEXFileType.Unspecified, GetFileType("noextension"))
    End Sub

End Class
