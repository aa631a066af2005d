' Fetches product and data version details from a SOAP update service and decides whether the
' running build needs an update. The constructor gives the service proxy the shared proxy settings
' and an authentication header. It then either calls GetSpecificVersion and parses the reply at
' once, or starts the async call, whose completion handler parses the reply and raises
' GetVersionsCompleted. ParseVersionInformation copies the first product's fields into the private
' fields that the properties expose, and SoftwareUpdateAvailable compares those values with this
' build's version. In async mode the properties keep their blank defaults until
' GetVersionsCompleted fires.
Imports System.Text

Public Class clsQUAVOVEXOnlineUpdates

    Public Const CONST_WEBSERVICE_USERNAME As String = "YOUR_SERVICE_USERNAME"
    Public Const CONST_WEBSERVICE_PASSWORD As String = "YOUR_SERVICE_PASSWORD"

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on the completion handler below is wired to
    ''' whichever service instance is assigned here.
    ''' </summary>
    Private WithEvents m_objOnlineUpdates As QUAVOVEXOnlineUpdates.Service
    ''' <summary>
    ''' Set only by ParseVersionInformation. SoftwareUpdateAvailable reads its ID, so until a reply
    ''' has been parsed that check ends in the Catch and yields the unknown result.
    ''' </summary>
    Private m_objProductinfo As QUAVOVEXOnlineUpdates.ProductType = Nothing
    Private m_objDataFiles As QUAVOVEXOnlineUpdates.TheFiles() = Nothing
    Private m_strUpdateURL As String = ""
    Private m_strInfoURL As String = ""
    Private m_strCurrentVersionNumber As String = ""
    Private m_strRequiredVersionNumber As String = ""
    Private m_strDataRequiredversionNumber As String = ""
    Private m_strDataNumber As String = ""
    Private m_strIssuedStamp As String = ""
    Private m_strModifiedDate As String = ""
    Private m_strProductName As String = ""

    ''' <summary>
    ''' Raised after every async completion, even when the reply was Nothing or failed to parse, so
    ''' listeners cannot assume the properties were filled.
    ''' </summary>
    Public Event GetVersionsCompleted()

    Public Property CurrentVersionNo() As String
        Get
            Return m_strCurrentVersionNumber
        End Get
        Set(ByVal value As String)
            m_strCurrentVersionNumber = value
        End Set
    End Property

    Public Property UpdateURL() As String
        Get
            Return m_strUpdateURL
        End Get
        Set(ByVal value As String)
            m_strUpdateURL = value
        End Set
    End Property

    Public Property InfoURL() As String
        Get
            Return m_strInfoURL
        End Get
        Set(ByVal value As String)
            m_strInfoURL = value
        End Set
    End Property

    Public Property RequiredVersion() As String
        Get
            Return m_strRequiredVersionNumber
        End Get
        Set(ByVal value As String)
            m_strRequiredVersionNumber = value
        End Set
    End Property

    Public Property DataFiles() As QUAVOVEXOnlineUpdates.TheFiles()
        Get
            Return m_objDataFiles
        End Get
        Set(ByVal value As QUAVOVEXOnlineUpdates.TheFiles())
            m_objDataFiles = value
        End Set
    End Property

    Public Property Data_DataNumber() As String
        Get
            Return m_strDataNumber
        End Get
        Set(ByVal value As String)
            m_strDataNumber = value
        End Set
    End Property

    Public Property Data_IssuedStamp() As String
        Get
            Return m_strIssuedStamp
        End Get
        Set(ByVal value As String)
            m_strIssuedStamp = value
        End Set
    End Property

    Public Property Data_ModifiedDate() As String
        Get
            Return m_strModifiedDate
        End Get
        Set(ByVal value As String)
            m_strModifiedDate = value
        End Set
    End Property

    Public Property Data_RequiredVersion() As String
        Get
            Return m_strDataRequiredversionNumber
        End Get
        Set(ByVal value As String)
            m_strDataRequiredversionNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Tests to see if a software update is available by checking required version against current version.
    ''' </summary>
    ''' <returns>Return -1 on error, 0 if no update, 1 if update required.</returns>
    Public ReadOnly Property SoftwareUpdateAvailable() As Integer
        Get
            Dim intReturn As Integer

            Try
                ' An empty required version is skipped. A malformed version string makes the
                ' Version constructor throw, and the result is -1.
                Dim objRequiredVersion As Version = Nothing
                If Not String.IsNullOrEmpty(RequiredVersion) Then objRequiredVersion = New Version(RequiredVersion)
                'We dont want to use the QuavovexWorkbench version number if its the successor product doing the call...
                Dim objThisVersion As Version
                ' For the "NorroVio" product, the version comes from the assembly that called this
                ' getter rather than from this application's own version info.
                If m_objProductinfo.ID = "NorroVio" Then
                    objThisVersion = System.Reflection.Assembly.GetCallingAssembly.GetName.Version
                Else
                    objThisVersion = My.Application.Info.Version
                End If

                Dim objCurrentversion As New Version(CurrentVersionNo)
                If objThisVersion.CompareTo(objCurrentversion) < 0 OrElse _
                   (objRequiredVersion IsNot Nothing AndAlso objThisVersion.CompareTo(objRequiredVersion) < 0) Then
                    Return enUpdate.Available
                Else
                    Return enUpdate.None
                End If
            Catch ex As Exception
                intReturn = enUpdate.Unknown
            End Try

            Return intReturn
        End Get
    End Property

    ''' <summary>
    ''' Every failure, including service and network errors, is swallowed here, so the version
    ''' fields stay at their defaults.
    ''' </summary>
    Public Sub New(ByVal bAsynchronous As Boolean, ByVal strProductName As String, _
                   Optional ByVal strPrefix As String = "")
        Try
            m_strProductName = strProductName

            'set the authentication details
            m_objOnlineUpdates = New QUAVOVEXOnlineUpdates.Service
            Dim objHeader As New QUAVOVEXOnlineUpdates.clsSoapHeaderAuth

            'Test for connectivity through proxy server
            m_objOnlineUpdates.Proxy = ProxySettings.ProxyInformation

            ' The credentials and the key are sent as Base64 of their ASCII bytes, and any
            ' non-ASCII character becomes '?' before encoding.
            Dim strUserName As String = Convert.ToBase64String(Encoding.ASCII.GetBytes(CONST_WEBSERVICE_USERNAME))
            Dim strPassword As String = Convert.ToBase64String(Encoding.ASCII.GetBytes(CONST_WEBSERVICE_PASSWORD))
            Dim strKeyString As String = modCommon.GetVolumeSerial("")
            ' With the prefix "ABC", the key becomes "ABC_" followed by the volume serial.
            If strPrefix <> "" Then
                strKeyString = strPrefix & "_" & strKeyString
            End If
            strKeyString = Convert.ToBase64String(Encoding.ASCII.GetBytes(strKeyString))

            With objHeader
                .Username = strUserName
                .Password = strPassword
                .KeyString = strKeyString
                ' An error from assigning ProductName alone is ignored, so the rest of the header
                ' is still sent.
                Try
                    .ProductName = m_strProductName
                Catch ex As Exception

                End Try

            End With
            ' The header must be attached before either call below so that the SOAP request
            ' carries it.
            m_objOnlineUpdates.clsSoapHeaderAuthValue = objHeader

            If bAsynchronous Then
                m_objOnlineUpdates.GetSpecificVersionAsync(m_strProductName)
            Else
                Dim objData As QUAVOVEXOnlineUpdates.GetSpecificVersionResultProduct() = m_objOnlineUpdates.GetSpecificVersion(m_strProductName)
                ParseVersionInformation(objData)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the first product in the reply is used. An empty reply clears m_objProductinfo but
    ''' leaves the previously stored strings untouched.
    ''' </summary>
    Private Sub ParseVersionInformation(ByVal objResult As QUAVOVEXOnlineUpdates.GetSpecificVersionResultProduct())
        m_objProductinfo = Nothing
        If objResult.Length > 0 Then
            m_objProductinfo = objResult(0)
        End If

        'We have versions of the data! Compare the versions with what is on the server and the CustomerID of the dataset number.
        If Not (m_objProductinfo Is Nothing) Then
            With m_objProductinfo
                m_strCurrentVersionNumber = .Version
                m_strRequiredVersionNumber = .RequiredVersion
                m_strUpdateURL = .URLDownload
                m_strInfoURL = .URLInfo
                If Not (.Data Is Nothing) Then
                    ' A blank data required version keeps the earlier value instead of overwriting
                    ' it, while the other data fields are always copied.
                    If Not (String.IsNullOrEmpty(.Data.Requiredversion)) Then
                        m_strDataRequiredversionNumber = .Data.Requiredversion
                    End If
                    m_objDataFiles = .Data.File
                    m_strDataNumber = .Data.DataNumber
                    m_strModifiedDate = .Data.DateModified
                    m_strIssuedStamp = .Data.IssuedStamp
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Errors while reading or parsing the result are swallowed, so the completion event below is
    ''' still raised.
    ''' </summary>
    Private Sub m_objOnlineUpdates_GetSpecificVersionCompleted(ByVal sender As Object, ByVal e As QUAVOVEXOnlineUpdates.GetSpecificVersionCompletedEventArgs) Handles m_objOnlineUpdates.GetSpecificVersionCompleted
        Try
            If Not e.Result Is Nothing Then
                ParseVersionInformation(e.Result)
            End If
        Catch ex As Exception
        End Try
        RaiseEvent GetVersionsCompleted()
    End Sub
End Class
