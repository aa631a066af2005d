' Holds one shared, lazily built WebCourier.Service and reads settings from
' Resources\QUAVOVEXSettings.config beside the executing assembly. The first read of
' PostOfficeConnection takes the URL from that config, or from a built-in fallback, and applies
' clsQUAVOVEXPerspectiveCommon.ProxyInformation. The file-name helpers return names unchanged.
Option Explicit On
Option Strict On

Imports System
Imports System.io
Imports System.Xml
Imports System.Reflection
Imports System.Web.Services.Protocols


Public Class clsWebCourierService

#Region "Members"

    Private Shared m_poservice As WebCourier.Service

#End Region

#Region "Properties"

    Public Shared Property PostOfficeConnection() As WebCourier.Service
        Get
            ' The service is built once and then reused, so later config or proxy changes apply
            ' only after the setter replaces the instance or sets it to Nothing.
            If m_poservice Is Nothing Then
                m_poservice = New WebCourier.Service

                Dim strurl As String = GetValueFromQUAVOVEXSettingsConfig("QUAVOVEXOnline", "QUAVOVEXPostOfficeUrl")
                If String.IsNullOrEmpty(strurl) Then
                    strurl = "http://devserver.example:100/PostOffice/Service.asmx"
                End If

                m_poservice.Url = strurl
                m_poservice.Proxy = clsQUAVOVEXPerspectiveCommon.ProxyInformation
            End If

            Return m_poservice
        End Get
        Set(ByVal Value As WebCourier.Service)
            m_poservice = Value
        End Set
    End Property

#End Region

#Region "Methods"

#Region "Public Methods"

    ''' <summary>
    ''' Reads &lt;assembly folder&gt;\Resources\QUAVOVEXSettings.config. A missing file, bad XML or
    ''' missing node all return "".
    ''' </summary>
    Public Shared Function GetValueFromQUAVOVEXSettingsConfig(ByVal strSection As String, ByVal strSettingName As String) As String

        Dim xdoc As XmlDocument
        Dim xelt As XmlElement
        Dim strresponse As String = ""
        Dim strpath As String
        Dim strxpath As String

        Try
            strpath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            strpath = Path.Combine(strpath, "Resources")
            strpath = Path.Combine(strpath, "QUAVOVEXSettings.config")

            xdoc = New XmlDocument
            xdoc.XmlResolver = Nothing
            xdoc.Load(strpath)

            ' The path is relative to the root element, for example
            ' QUAVOVEXOnline/QUAVOVEXPostOfficeUrl/value.
            strxpath = strSection & "/" & strSettingName & "/value"

            ' An empty section would give "/X/value", which XPath resolves from the document root,
            ' so the slash is stripped to give "X/value".
            strxpath = strxpath.TrimStart("/"c)

            xelt = CType(xdoc.DocumentElement.SelectSingleNode(strxpath), XmlElement)
            If (Not (xelt Is Nothing)) Then
                strresponse = xelt.InnerText
            End If

        Catch Ex As Exception

            Return strresponse

        End Try

        ' End of processing
        Return strresponse

    End Function

    ''' <summary>
    ''' Runs only the file name through GetPostOfficeFiendlyName and rejoins it with the directory;
    ''' a path that FileInfo rejects is returned as given.
    ''' </summary>
    Public Shared Function GetPostOfficeFriendlyFileName(ByVal strFileName As String) As String

        Dim fi As FileInfo
        Dim strFriendly As String

        Try
            fi = New FileInfo(strFileName)
            strFriendly = GetPostOfficeFiendlyName(fi.Name)
            strFriendly = Path.Combine(fi.DirectoryName, strFriendly)
        Catch Ex As System.Exception
            strFriendly = strFileName
        End Try

        Return strFriendly

    End Function

    Public Shared Function GetPostOfficeFiendlyName(ByVal strName As String) As String
        Return strName
    End Function

#End Region

#End Region

End Class
