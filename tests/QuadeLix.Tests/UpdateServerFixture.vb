Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the update-server stand-in on a free port of 127.0.0.1 and points the update service
''' setting at it. Also built into TalnoVel.Tests.
''' </summary>
Friend Class UpdateServerFixture
    Implements IDisposable

    ''' <summary>
    ''' The version server is started in the constructor and stopped in Dispose, so it runs for the
    ''' fixture's whole life.
    ''' </summary>
    Private ReadOnly m_objServer As UpdateServer.VersionServer
    ''' <summary>
    ''' Path.GetTempFileName creates an empty temporary file. The constructor writes the versions
    ''' XML into it, the server reads it, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_strFile As String = Path.GetTempFileName()

    ''' <summary>strVersions replaces the usual versions file.</summary>
    Public Sub New(Optional ByVal strVersions As String = Nothing)
        File.WriteAllText(m_strFile, If(strVersions,
            "<Versions>" &
            "<Product><ID>NorroVio</ID><Version>99.0.0.0</Version><RequiredVersion>98.0</RequiredVersion><URLDownload>http://updates.example/n.msi</URLDownload><URLInfo>http://updates.example/n.htm</URLInfo>" &
            "<Data><Requiredversion>3.1</Requiredversion><DataNumber>42</DataNumber><DateModified>2026-01-02</DateModified><IssuedStamp>S1</IssuedStamp></Data></Product>" &
            "<Product><ID>CostTracking</ID><Version>99.0.0.0</Version><RequiredVersion>1.0</RequiredVersion><URLDownload>http://127.0.0.1:1/c.msi</URLDownload><URLInfo>http://127.0.0.1:1/c.htm</URLInfo></Product>" &
            "<Product><ID>PrisaNex</ID><Version>0.0.0.1</Version><RequiredVersion>0.0.0.1</RequiredVersion><URLDownload>http://updates.example/p.msi</URLDownload><URLInfo>http://updates.example/p.htm</URLInfo></Product>" &
            "</Versions>"))
        ' Binding to port 0 lets the system choose a free loopback port. The listener is stopped
        ' at once so the version server can take that port number.
        Dim objPort As New TcpListener(IPAddress.Loopback, 0)
        objPort.Start()
        Dim intPort As Integer = CType(objPort.LocalEndpoint, IPEndPoint).Port
        objPort.Stop()
        m_objServer = New UpdateServer.VersionServer("http://127.0.0.1:" & intPort & "/", m_strFile)
        m_objServer.Start()
        ' The client is given the service page on the same port, so update requests from the code
        ' under test reach this server.
        PointClientAt("http://127.0.0.1:" & intPort & "/VersionInfo.asmx")
    End Sub

    Public Shared Sub PointClientAt(ByVal strUrl As String)
        ' A WebProxy with no address sends requests directly, with no proxy, to the local server.
        Global.QuadeLix.My.MySettings.Default("QuadeLix_QUAVOVEXOnlineUpdates_Service") = strUrl
        Global.QuadeLix.ProxySettings.ProxyInformation = New WebProxy()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is stopped before its versions file is deleted.
        m_objServer.Stop()
        File.Delete(m_strFile)
    End Sub
End Class
