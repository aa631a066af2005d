Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the update-server stand-in on a free port of 127.0.0.1 and points the update service
''' setting at it; drives forms without blocking.
''' </summary>
Friend Class UpdateServerFixture
    Implements IDisposable

    Private ReadOnly m_objServer As UpdateServer.VersionServer
    Private ReadOnly m_strFile As String = Path.GetTempFileName()

    Public Sub New()
        File.WriteAllText(m_strFile,
            "<Versions>" &
            "<Product><ID>NorroVio</ID><Version>99.0.0.0</Version><RequiredVersion>98.0</RequiredVersion><URLDownload>http://updates.example/n.msi</URLDownload><URLInfo>http://updates.example/n.htm</URLInfo>" &
            "<Data><Requiredversion>3.1</Requiredversion><DataNumber>42</DataNumber><DateModified>2026-01-02</DateModified><IssuedStamp>S1</IssuedStamp></Data></Product>" &
            "<Product><ID>CostTracking</ID><Version>99.0.0.0</Version><RequiredVersion>1.0</RequiredVersion><URLDownload>http://updates.example/c.msi</URLDownload><URLInfo>http://updates.example/c.htm</URLInfo></Product>" &
            "<Product><ID>PrisaNex</ID><Version>0.0.0.1</Version><RequiredVersion>0.0.0.1</RequiredVersion><URLDownload>http://updates.example/p.msi</URLDownload><URLInfo>http://updates.example/p.htm</URLInfo></Product>" &
            "</Versions>")
        Dim objPort As New TcpListener(IPAddress.Loopback, 0)
        objPort.Start()
        Dim intPort As Integer = CType(objPort.LocalEndpoint, IPEndPoint).Port
        objPort.Stop()
        m_objServer = New UpdateServer.VersionServer("http://127.0.0.1:" & intPort & "/", m_strFile)
        m_objServer.Start()
        PointClientAt("http://127.0.0.1:" & intPort & "/VersionInfo.asmx")
    End Sub

    Public Shared Sub PointClientAt(ByVal strUrl As String)
        Global.QuadeLix.My.MySettings.Default("QuadeLix_QUAVOVEXOnlineUpdates_Service") = strUrl
        Global.QuadeLix.ProxySettings.ProxyInformation = New WebProxy()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objServer.Stop()
        File.Delete(m_strFile)
    End Sub
End Class

Friend Module FormDriver

    ''' <summary>
    ''' Runs action; every message box it opens is closed at once and its caption kept.
    ''' </summary>
    Public Function CloseMessageBoxes(ByVal action As Action) As List(Of String)
        Dim lstCaptions As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType.Name.Contains("MessageBox") AndAlso f.Visible Then
                                       lstCaptions.Add(f.Text)
                                       f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
        Return lstCaptions
    End Function

    ''' <summary>
    ''' Pumps messages until done returns True, for at most ten seconds.
    ''' </summary>
    Public Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim datEnd As Date = Now.AddSeconds(10)
        While Not done() AndAlso Now < datEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    Public Function Ctl(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Sub CallPrivate(ByVal obj As Object, ByVal name As String, ByVal ParamArray args As Object())
        obj.GetType.GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(obj, args)
    End Sub

End Module
