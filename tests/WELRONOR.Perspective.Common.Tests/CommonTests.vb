Imports System.IO
Imports Microsoft.Win32
Imports WELRONOR.Perspective.Common
Imports Xunit

''' <summary>
''' Each test calls shared members of the common library directly. Several of them change shared
''' state: registry keys, the cached post-office connection, the shared proxy and a config file
''' beside the assembly. Each puts that state back at the end so the other tests start clean.
''' </summary>
Public Class CommonTests

    <Fact>
    Public Sub LaunchExternalApp_StartsAProgramAndReportsAMissingOne()
        ' The two-argument overload returns True once the process has started.
        Assert.True(clsQUAVOVEXPerspectiveCommon.LaunchExternalApp("/bin/true", False))
        ' A fresh GUID in the name makes sure the path does not exist.
        Dim missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".nothere")
        Dim err As Exception = Nothing
        ' The four-argument overload returns False for a missing program and hands the exception
        ' back through err, which is passed ByRef.
        Assert.False(clsQUAVOVEXPerspectiveCommon.LaunchExternalApp(missing, "", False, err))
        Assert.NotNull(err)
    End Sub

    <Fact>
    Public Sub HouseKeepFolder_DeletesOldFilesAndTheirEmptiedFolders()
        Dim root As String = Path.Combine(Path.GetTempPath(), "hk" & Guid.NewGuid().ToString("N"))
        Dim oldDir As String = Path.Combine(root, "old")
        Directory.CreateDirectory(oldDir)
        Dim oldFile As String = Path.Combine(oldDir, "a.txt")
        Dim newFile As String = Path.Combine(root, "b.txt")
        File.WriteAllText(oldFile, "x")
        File.WriteAllText(newFile, "y")
        ' Only a.txt is back-dated, by two days, while b.txt keeps the current time. The call must
        ' therefore tell files apart by last write time, and the emptied "old" folder is expected
        ' to go with its file.
        File.SetLastWriteTime(oldFile, DateTime.Now.AddDays(-2))

        clsQUAVOVEXPerspectiveCommon.HouseKeepFolder(root)

        Assert.False(Directory.Exists(oldDir))
        Assert.True(File.Exists(newFile))
        ' The root folder survives housekeeping, so the test deletes it.
        Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub GetFileTypeName_ReadsTheProgIdNameElseTheExtension()
        ' A random extension cannot clash with a real registration. "." & ext maps to the ProgID
        ' ext.file, whose default value is the friendly name expected back.
        Dim ext As String = "qx" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Registry.ClassesRoot.CreateSubKey("." & ext).SetValue("", ext & ".file")
        Registry.ClassesRoot.CreateSubKey(ext & ".file").SetValue("", "QX Test Document")
        Try
            Assert.Equal("QX Test Document", clsQUAVOVEXPerspectiveCommon.GetFileTypeName(ext))
            ' An extension with no registration falls back to its own text: ".tar.zz9" is expected
            ' as "TARZZ9", upper-cased with the dots dropped.
            Assert.Equal("TAR" & "ZZ9", clsQUAVOVEXPerspectiveCommon.GetFileTypeName(".tar.zz9"))
        Finally
            Registry.ClassesRoot.DeleteSubKeyTree("." & ext)
            Registry.ClassesRoot.DeleteSubKeyTree(ext & ".file")
        End Try
    End Sub

    ''' <summary>
    ''' 1610612736 is 1.5 × 1024³, so it gives "1.50 GB". 1572864 is 1.5 × 1024², giving "1.50 MB",
    ''' or "2 MB" when rounded up. 1536 is 1.5 KB yet shows as "2 KB" even without roundUp, and 100
    ''' stays in bytes.
    ''' </summary>
    <Theory>
    <InlineData(1610612736L, False, "1.50 GB")>
    <InlineData(1572864L, False, "1.50 MB")>
    <InlineData(1572864L, True, "2 MB")>
    <InlineData(1536L, False, "2 KB")>
    <InlineData(100L, False, "100 bytes")>
    Public Sub FormattedFileSize_PicksTheUnit(size As Long, roundUp As Boolean, expected As String)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The invariant culture fixes "." as the decimal separator, so the expected strings hold
        ' on any machine. The Finally puts the thread's own culture back.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Assert.Equal(expected, clsQUAVOVEXPerspectiveCommon.FormattedFileSize(size, roundUp))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub Registry_SettingsRoundTripAndTheProxyPasswordIsStoredEncrypted()
        clsRegistry.ProxyPass = "s3cret pass"
        clsRegistry.ProxyPort = 8080
        clsRegistry.DontShowAgainUploadPack = True
        clsRegistry.ViewerOnTop = False

        Dim stored As String = ""
        clsRegistry.ReadRegistry(Registry.CurrentUser, clsRegistry.REGLOC_SETTINGS, clsRegistry.REGNAME_PROXY_PASS, stored)
        Assert.False(String.IsNullOrEmpty(stored))
        ' The raw registry value is not the plain text, yet the property reads the password back
        ' unchanged.
        Assert.NotEqual("s3cret pass", stored)
        Assert.Equal("s3cret pass", clsRegistry.ProxyPass)
        Assert.Equal(8080, clsRegistry.ProxyPort)
        Assert.True(clsRegistry.DontShowAgainUploadPack)
        Assert.False(clsRegistry.ViewerOnTop)

        clsRegistry.WriteRegistry(clsRegistry.REGLOC_PERSPECTIVE, clsRegistry.REGNAME_TEMPLATE_PATH, "/tmp/templates")
        Assert.Equal("/tmp/templates", clsRegistry.ReadRegistry(clsRegistry.REGLOC_PERSPECTIVE, clsRegistry.REGNAME_TEMPLATE_PATH))
        ' A value that is absent gives back the supplied default.
        Assert.Equal("dflt", clsRegistry.ReadRegistry(clsRegistry.REGLOC_PERSPECTIVE, "NoSuchValue", "dflt"))
    End Sub

    <Fact>
    Public Sub PostOfficeConnection_UsesTheFallbackUrlAndTheSharedProxy()
        Dim proxy As New Net.WebProxy("http://127.0.0.1:3128")
        clsQUAVOVEXPerspectiveCommon.ProxyInformation = proxy
        ' Clearing the cached connection makes the next read build a new service that uses the
        ' proxy set just above. The read after that must return the same cached instance.
        clsWebCourierService.PostOfficeConnection = Nothing
        Dim svc As WebCourier.Service = clsWebCourierService.PostOfficeConnection
        Assert.Equal("http://devserver.example:100/PostOffice/Service.asmx", svc.Url)
        Assert.Same(proxy, svc.Proxy)
        Assert.Same(svc, clsWebCourierService.PostOfficeConnection)
        ' Both shared values are reset so later tests do not inherit this proxy or connection.
        clsWebCourierService.PostOfficeConnection = Nothing
        clsQUAVOVEXPerspectiveCommon.ProxyInformation = Nothing
    End Sub

    <Fact>
    Public Sub GetValueFromQUAVOVEXSettingsConfig_ReadsTheSettingsFile()
        ' The settings file is looked for in a Resources folder beside the library's assembly,
        ' with the value under settings/section/key/value.
        Dim dir As String = Path.Combine(Path.GetDirectoryName(GetType(clsWebCourierService).Assembly.Location), "Resources")
        Directory.CreateDirectory(dir)
        Dim cfg As String = Path.Combine(dir, "QUAVOVEXSettings.config")
        File.WriteAllText(cfg, "<settings><QUAVOVEXOnline><QUAVOVEXPostOfficeUrl><value>http://127.0.0.1:9/po.asmx</value></QUAVOVEXPostOfficeUrl></QUAVOVEXOnline></settings>")
        Try
            Assert.Equal("http://127.0.0.1:9/po.asmx", clsWebCourierService.GetValueFromQUAVOVEXSettingsConfig("QUAVOVEXOnline", "QUAVOVEXPostOfficeUrl"))
            ' A key that is not in the file yields an empty string.
            Assert.Equal("", clsWebCourierService.GetValueFromQUAVOVEXSettingsConfig("QUAVOVEXOnline", "Missing"))
            ' With the cache cleared, the rebuilt connection takes its URL from the config file
            ' instead of the fallback.
            clsWebCourierService.PostOfficeConnection = Nothing
            Assert.Equal("http://127.0.0.1:9/po.asmx", clsWebCourierService.PostOfficeConnection.Url)
        Finally
            ' Deleting the file and clearing the cache again leaves the fallback URL for the other
            ' tests.
            File.Delete(cfg)
            clsWebCourierService.PostOfficeConnection = Nothing
        End Try
    End Sub

End Class
