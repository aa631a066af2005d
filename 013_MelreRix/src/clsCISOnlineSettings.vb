' Keeps the current user's CIS and BRegs sign-in details and the chosen CIS product code, loading
' them from a registry key under the current-user hive that is built from ServiceLevelName.
' Construction reads the registry first and then the admin options, so locked admin values replace
' what the registry gave and set the matching lock flag. Passwords are held in memory as plain
' text: Decrypt is applied when reading from the registry and Encrypt when writing back through
' WriteSettingsToRegistry. GetSharedInstance caches one instance and builds a fresh one on
' request.
Option Strict On
Option Explicit On

Imports Microsoft.win32

''' <summary>
''' CIS Online authentication details stored in the registry
''' </summary>
Public Class clsCISOnlineSettings

    ''' <summary>
    ''' Cached instance returned by GetSharedInstance; a re-read replaces it with a new object, so
    ''' callers still holding the old one keep its old values.
    ''' </summary>
    Private Shared m_objSharedInstance As clsCISOnlineSettings

#Region " Constants "
    ''' <summary>
    ''' Key path template: {0} takes ServiceLevelName and {1} takes REG_KEY_OPTIONS, so all the
    ''' values below live in one "Options" subkey per service level.
    ''' </summary>
    Private Const REG_KEY_QUAVOVEX As String = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\{0}\{1}"
    Private Const REG_KEY_OPTIONS As String = "Options"
    ''' <summary>
    ''' Value names inside that key; the two password values are stored encrypted and the others as
    ''' plain text.
    ''' </summary>
    Private Const REG_NAME_CIS_USERNAME As String = "CISUsername"
    Private Const REG_NAME_CIS_PASSWORD As String = "CISPassword"
    Private Const REG_NAME_CIS_PRODUCT As String = "CISProduct"
    Private Const REG_NAME_BREGS_USERNAME As String = "BRegsUsername"
    Private Const REG_NAME_BREGS_PASSWORD As String = "BRegsPassword"
#End Region

#Region " Member variables "
    Private m_strCISUsername As String
    Private m_strCISPassword As String
    Private m_strCISProductCode As String
    Private m_strBregsUrl As String
    Private m_strBregsUsername As String
    Private m_strBregsPassword As String

    Private m_boolCISLocked As Boolean
    Private m_boolBRegsLocked As Boolean

    Private m_colCISProducts As Dictionary(Of String, String)

#End Region

#Region " CIS Product KVPs "
    'Set up a Dictionary of Code,Name KVPs for all CIS products...
    ' If we do not have an Http POST URL for a product, it can not be searched at present...
    Dim CISProduct_CISUK As New KeyValuePair(Of String, String)("cistest.cisnbs", "Test Site")
    Dim CISProduct_CISNBSB As New KeyValuePair(Of String, String)("cisuk", "CIS UK")
    Dim CISProduct_ICIS As New KeyValuePair(Of String, String)("icis", "ICIS")
    Dim CISProduct_PICIS As New KeyValuePair(Of String, String)("pro-ici", "PiCiS")
    Dim CISProduct_CISBR As New KeyValuePair(Of String, String)("cisuk-br", "Building Regulations")
#End Region

#Region " Enumerations "
    Enum CISProduct
        CIS = 0       ' [CIS]
        CISNBSB = 1  ' [CIS/QUAVOVEX/B]
        ICIS = 2     ' [iCIS]
        PICIS = 3    ' [Pro*iCiS]
        CISBR = 4    ' [CIS BR]
    End Enum
#End Region

#Region " Properties "

    ''' <summary>
    ''' Setters change only the in-memory copy; nothing reaches the registry until
    ''' WriteSettingsToRegistry is called.
    ''' </summary>
    Public Property CIS_Username() As String
        Get
            Return m_strCISUsername
        End Get
        Set(ByVal Value As String)
            m_strCISUsername = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the decrypted password; encryption is applied only when writing to the registry.
    ''' </summary>
    Public Property CIS_Password() As String
        Get
            Return m_strCISPassword
        End Get
        Set(ByVal Value As String)
            m_strCISPassword = Value
        End Set
    End Property
    Public Property CIS_ProductCode() As String
        Get
            Return m_strCISProductCode
        End Get
        Set(ByVal Value As String)
            m_strCISProductCode = Value
        End Set
    End Property

    Public Property BRegs_Username() As String
        Get
            Return m_strBregsUsername
        End Get
        Set(ByVal Value As String)
            m_strBregsUsername = Value
        End Set
    End Property

    Public Property BRegs_Password() As String
        Get
            Return m_strBregsPassword
        End Get
        Set(ByVal Value As String)
            m_strBregsPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Both lock flags are recomputed by ReadAdminOptions on every construction, so a value set
    ''' here lasts only for this instance.
    ''' </summary>
    Public Property CIS_Admin_Lock() As Boolean
        Get
            Return m_boolCISLocked
        End Get
        Set(ByVal Value As Boolean)
            m_boolCISLocked = Value
        End Set
    End Property

    Public Property Building_Regualtions_Admin_Lock() As Boolean
        Get
            Return m_boolBRegsLocked
        End Get
        Set(ByVal Value As Boolean)
            m_boolBRegsLocked = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the field itself rather than a copy, so callers share and can change the same
    ''' dictionary.
    ''' </summary>
    Public ReadOnly Property CIS_Products() As Dictionary(Of String, String)
        Get
            Return m_colCISProducts
        End Get
    End Property

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Reads five values from one key in a fixed order; a missing or empty value leaves the
    ''' matching field as an empty string rather than Nothing.
    ''' </summary>
    Private Sub ReadSettingsFromRegistry()
        Dim strRegKey As String
        Dim strOutput As String = String.Empty

        ' If any read throws, the catch ignores it and the fields not yet reached keep their
        ' previous values, which are Nothing on a new instance.
        Try
            'Read CIS online settings first
            strRegKey = String.Format(REG_KEY_QUAVOVEX, ServiceLevelName, REG_KEY_OPTIONS)
            ' strOutput is cleared before each read so an absent value cannot inherit the previous
            ' field's text.
            strOutput = String.Empty
            ReadRegistry(Registry.CurrentUser, strRegKey, REG_NAME_CIS_USERNAME, strOutput)
            If Not String.IsNullOrEmpty(strOutput) Then
                m_strCISUsername = strOutput
            Else
                m_strCISUsername = ""
            End If

            strOutput = String.Empty
            'Password is read encoded, and then decoded...
            ReadRegistry(Registry.CurrentUser, strRegKey, REG_NAME_CIS_PASSWORD, strOutput)
            If Not String.IsNullOrEmpty(strOutput) Then
                ' Decrypt is only called for non-empty text, so an absent password stays an empty
                ' string.
                m_strCISPassword = clsQUAVOVEXEncrypt.Decrypt(strOutput)
            Else
                m_strCISPassword = ""
            End If

            strOutput = String.Empty
            ReadRegistry(Registry.CurrentUser, strRegKey, REG_NAME_CIS_PRODUCT, strOutput)
            If Not String.IsNullOrEmpty(strOutput) Then
                m_strCISProductCode = strOutput
            Else
                m_strCISProductCode = ""
            End If

            strOutput = String.Empty
            ReadRegistry(Registry.CurrentUser, strRegKey, REG_NAME_BREGS_USERNAME, strOutput)
            If Not String.IsNullOrEmpty(strOutput) Then
                m_strBregsUsername = strOutput
            Else
                m_strBregsUsername = ""
            End If

            strOutput = String.Empty
            ReadRegistry(Registry.CurrentUser, strRegKey, REG_NAME_BREGS_PASSWORD, strOutput)
            If Not String.IsNullOrEmpty(strOutput) Then
                m_strBregsPassword = clsQUAVOVEXEncrypt.Decrypt(strOutput)
            Else
                m_strBregsPassword = ""
            End If

        Catch ex As Exception
            ' Ignore all errors...
        End Try

    End Sub
#End Region

#Region " Public methods "

    ''' <summary>
    ''' Allow override of this from the clsCISManager constructor
    ''' </summary>
    Public Sub WriteSettingsToRegistry()
        ' Writes the current field values, including any that ReadAdminOptions took from the admin
        ' options, so locked admin values end up in the user's key as well. Usernames and product
        ' code go first, then the two encrypted passwords; a failure part-way leaves the earlier
        ' values written and is ignored.
        Dim strRegKey As String = String.Empty
        Try
            strRegKey = String.Format(REG_KEY_QUAVOVEX, ServiceLevelName, REG_KEY_OPTIONS)
            WriteRegistry(Registry.CurrentUser, strRegKey, REG_NAME_CIS_USERNAME, m_strCISUsername)
            WriteRegistry(Registry.CurrentUser, strRegKey, REG_NAME_BREGS_USERNAME, m_strBregsUsername)
            WriteRegistry(Registry.CurrentUser, strRegKey, REG_NAME_CIS_PRODUCT, m_strCISProductCode)

            'encode the passwords
            Dim strEncodedCISPassword As String = clsQUAVOVEXEncrypt.Encrypt(m_strCISPassword)
            Dim strEncodedBregsPassword As String = clsQUAVOVEXEncrypt.Encrypt(m_strBregsPassword)

            WriteRegistry(Registry.CurrentUser, strRegKey, REG_NAME_CIS_PASSWORD, strEncodedCISPassword)
            WriteRegistry(Registry.CurrentUser, strRegKey, REG_NAME_BREGS_PASSWORD, strEncodedBregsPassword)

        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Loads clsAdminOptions from AdminXmlFileLocation; a lock applies only when its text equals
    ''' "True", and then each non-empty admin value overwrites the field while empty ones leave the
    ''' registry value. Admin passwords are assigned as given, with no Decrypt. Example: CIS_Lock
    ''' "True", CIS_Username "a" and an empty CIS_Password give username "a", the registry password
    ''' and CIS_Admin_Lock True.
    ''' </summary>
    Private Sub ReadAdminOptions()
        'See if values are rewritten by admin lock settings
        Try
            ' If creating or reading the admin options throws, the registry values stay in place
            ' and lock flags not yet reset keep their value, False on a new instance.
            Dim objAdmin As New clsAdminOptions(AdminXmlFileLocation)
            With objAdmin
                m_boolCISLocked = False
                If Not String.IsNullOrEmpty(.CIS_Lock) And .CIS_Lock = "True" Then
                    m_boolCISLocked = True
                    If Not String.IsNullOrEmpty(.CIS_Username) Then m_strCISUsername = .CIS_Username
                    If Not String.IsNullOrEmpty(.CIS_Password) Then m_strCISPassword = .CIS_Password
                    If Not String.IsNullOrEmpty(.CIS_Product) Then m_strCISProductCode = .CIS_Product
                End If
                m_boolBRegsLocked = False
                If Not String.IsNullOrEmpty(.Building_Regs_Lock) And .Building_Regs_Lock = "True" Then
                    m_boolBRegsLocked = True
                    If Not String.IsNullOrEmpty(.Building_Regs_Username) Then m_strBregsUsername = .Building_Regs_Username
                    If Not String.IsNullOrEmpty(.Building_Regs_Password) Then m_strBregsPassword = .Building_Regs_Password
                End If
            End With
        Catch ex As Exception
            'do nowt
        End Try

    End Sub


    ''' <summary>
    ''' We only expect a single instance of the object
    ''' </summary>
    ''' <returns>clsCISOnlineSettings</returns>
    Public Shared Function GetSharedInstance(Optional ByVal bReRead As Boolean = False) As clsCISOnlineSettings
        ' Builds the instance on first call or whenever bReRead is True; the new object re-reads
        ' both the registry and the admin options.
        If m_objSharedInstance Is Nothing OrElse bReRead = True Then
            m_objSharedInstance = New clsCISOnlineSettings(True)
        End If
        Return m_objSharedInstance
    End Function


    ''' <summary>
    ''' Registry values are loaded first so ReadAdminOptions can override them. With
    ''' bReadLastSettings False the registry is skipped, so only locked admin values can fill the
    ''' fields and the rest stay Nothing.
    ''' </summary>
    Public Sub New(Optional ByVal bReadLastSettings As Boolean = True)
        If bReadLastSettings Then
            'No values passed in. Use values from registry if present...
            ReadSettingsFromRegistry()
        End If

        'See if values are rewritten by admin lock settings
        ReadAdminOptions()

    End Sub

#End Region

End Class
