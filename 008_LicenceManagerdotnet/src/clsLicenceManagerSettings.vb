' Holds where a product's licence store file lives (drive, directory, file name and backup path)
' and loads or saves those settings. GetSettingsFromRegistry fills the fields from values under
' HKEY_LOCAL_MACHINE when a registry key opens. Otherwise it reads a licenceSettings.config XML
' file, whose location depends on whether the calling application is the product itself; Init runs
' it and discards errors. SaveSettingsInRegistry writes the same fields into that XML file beside
' the executable, creating the file's skeleton when absent, and then deletes the fixed HKLM key.
' SelectLicenceFile lets the user pick the file, splits the chosen path with ParseLicenceFilePath,
' saves, reloads and checks the file exists, while BuildPath joins the fields back into
' LicenceFilePath. Product must be set before loading, since each lookup uses its registry names.
Imports System.IO
Imports System.Collections.Generic
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class clsLicenceManagerSettings

    Private Const m_strClassname As String = "clsLicenceManagerSettings"

    ''' <summary>
    ''' Path under HKEY_LOCAL_MACHINE opened by GetSettingsFromRegistry; an empty string is treated
    ''' there as no key at all, so the XML settings file is read instead.
    ''' </summary>
    Private m_strRegistryKey As String = "Software\QUAVABEX Ltd.\LicenceManager"

    Private m_strMachineID As String
    Private m_strUserID As String
    Private m_strLicenceFileDirectory As String
    Private m_strLicenceFileDirectoryBackup As String
    ''' <summary>
    ''' Either a two-character drive such as "C:" or a UNC prefix such as "\\server\share", as split
    ''' out by ParseLicenceFilePath; BuildPath adds the backslash after it.
    ''' </summary>
    Private m_strLicenceFileDrive As String
    Private m_strLicenceFileDriveBackup As String
    ''' <summary>
    ''' Creation info read from the registry in the legacy branch of GetSettingsFromRegistry, where
    ''' it is parsed for drive, directory and file name; it is not the value LicenceCreationInfo
    ''' returns.
    ''' </summary>
    Private m_strLicenceCreationInfo As String
    Private m_strLicenceFileName As String
    Private m_strLicenceFileNameBackup As String
    Private m_strRequestCode As String = ""
    ''' <summary>
    ''' Creation info read from the XML settings file and written back by SaveSettingsInRegistry;
    ''' this is the value LicenceCreationInfo exposes.
    ''' </summary>
    Private m_strCreationInfo As String
    Private m_intClassDebugID As Integer
    ''' <summary>
    ''' Full path chosen in SelectLicenceFileBackup; it is only held here and reaches the settings
    ''' file on the next SaveSettingsInRegistry.
    ''' </summary>
    Private m_strBackupPath As String
    Private m_Product As clsProduct

    ''' <summary>
    ''' Raised by LicenceFileExists when the built path does not name an existing file.
    ''' </summary>
    Public Event CreateNewLicenceFile()
    Public Event UpdateLicenceReqestCode()

#Region "Properties"
    ' This property is required in v2.0 of the Licence Manager.
    Public Property RequestCode() As String
        Get
            RequestCode = m_strRequestCode
        End Get
        Set(ByVal Value As String)
            m_strRequestCode = Value
        End Set
    End Property

    Public Property Product() As clsProduct
        Get
            Product = m_Product
        End Get
        Set(ByVal Value As clsProduct)
            m_Product = Value
        End Set
    End Property
    Friend Property RegistryKey() As String
        Get
            RegistryKey = m_strRegistryKey
        End Get
        Set(ByVal Value As String)
            m_strRegistryKey = Value
        End Set
    End Property

    Public ReadOnly Property MachineID() As String
        Get
            Try
                MachineID = m_strMachineID
            Catch excep As Exception
                MachineID = Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property UserID() As String
        Get
            Try
                UserID = m_strUserID
            Catch excep As Exception
                UserID = ""
            End Try
        End Get
    End Property

    Public ReadOnly Property LicenceFilePath() As String
        Get
            Try
                ' Rebuilt on every read from the current drive, directory and name fields, so it
                ' changes as soon as any of them is set.
                LicenceFilePath = BuildPath()
            Catch excep As Exception
                LicenceFilePath = Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property LicenceCreationInfo() As String
        Get
            LicenceCreationInfo = m_strCreationInfo
        End Get
    End Property

    Public ReadOnly Property ClassDebugID() As Integer
        Get
            Try
                ClassDebugID = m_intClassDebugID
            Catch excep As Exception
            End Try
        End Get
    End Property

    Public Property LicenceFileDrive() As String
        Get
            Try
                LicenceFileDrive = m_strLicenceFileDrive
            Catch excep As Exception
                LicenceFileDrive = Nothing
            End Try
        End Get

        Set(ByVal Value As String)
            Try
                m_strLicenceFileDrive = Value
            Catch excep As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Shows an open-file dialog filtered to the licence store extension. On OK the chosen path is
    ''' split into the fields, written out, read back and checked on disk, and the result is whether
    ''' the file exists. Cancel gives False, and an exception leaves the function's default False.
    ''' </summary>
    Public Function SelectLicenceFile(ByRef strDialogTitle As String) As Boolean

        Dim blnFileExists As Boolean
        Dim cdlOFN As System.Windows.Forms.OpenFileDialog
        Dim uncFilepath As String
        Dim excep As Exception

        Try
            ' Some initialisation.
            blnFileExists = False

            ' In order to find a file it is useful to present the user with a file selection dialog box.
            cdlOFN = New System.Windows.Forms.OpenFileDialog()
            uncFilepath = ""

            With cdlOFN
                ' Set the dialog's properties.
                .DefaultExt = STR_LICSTORE_EXTENSION
                .Filter = "QUAVOVEX Licence Files (*" & STR_LICSTORE_EXTENSION & ")|*" & STR_LICSTORE_EXTENSION
                .Title = strDialogTitle
                .FileName = "LicStore" & STR_LICSTORE_EXTENSION
                .InitialDirectory = LicenceFilePath

                ' Show the dialog, ready to accept the filepath of the licence file.
                If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                    ' The extra parentheses pass a copy of FileName, so ParseLicenceFilePath's
                    ' ByRef rewrite to UNC form does not alter the dialog's property.
                    ParseLicenceFilePath((.FileName))
                    SaveSettingsInRegistry()
                    ' Reloading after the save makes the fields match what was just persisted
                    ' before LicenceFileExists builds the path from them.
                    GetSettingsFromRegistry()
                    SelectLicenceFile = LicenceFileExists()
                Else
                    SelectLicenceFile = False
                End If
            End With

        Catch excep
        End Try
    End Function

    ''' <summary>
    ''' Only records the path chosen in a save dialog; no file is copied here. Returns True on OK
    ''' and False on cancel or on an exception.
    ''' </summary>
    Public Function SelectLicenceFileBackup(ByRef strDialogTitle As String) As Boolean

        Dim cdlOFN As System.Windows.Forms.SaveFileDialog
        Dim lExitCode As String
        Dim excep As Exception

        Try
            ' Disable standard error handling in case the user cancels out of the save as dialog, otherwise the user
            ' will get an error message and/or the program will crash.
            SelectLicenceFileBackup = False

            ' In order to find a file it is useful to present the user with a file selection dialog
            '  box.
            cdlOFN = New System.Windows.Forms.SaveFileDialog

            With cdlOFN
                ' Set the dialog's properties.
                .DefaultExt = STR_LICSTORE_EXTENSION
                .Filter = "QUAVOVEX Licence Files (*" & STR_LICSTORE_EXTENSION & ")|*" & STR_LICSTORE_EXTENSION
                .Title = strDialogTitle
                .FileName = "Backup of " & m_strLicenceFileName
                ' With an empty directory this gives "C:\" for drive "C:", and "\\server\share\"
                ' for a UNC drive.
                .InitialDirectory = m_strLicenceFileDrive & "\" & m_strLicenceFileDirectory
                lExitCode = .ShowDialog().ToString
                ' The dialog result is compared through its name text, which matches only when OK
                ' was pressed.
                If lExitCode = System.Windows.Forms.DialogResult.OK.ToString Then
                    m_strBackupPath = .FileName

                    SelectLicenceFileBackup = True
                Else
                    ' User pressed cancel
                    SelectLicenceFileBackup = False
                End If
            End With

        Catch excep
        End Try
    End Function

    Public Property LicenceFileDirectory() As String
        Get
            Try
                LicenceFileDirectory = m_strLicenceFileDirectory
            Catch excep As Exception
                LicenceFileDirectory = ""
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                m_strLicenceFileDirectory = Value
            Catch excep As Exception
            End Try
        End Set
    End Property

    Public Property LicenceFileName() As String
        Get
            Try
                LicenceFileName = m_strLicenceFileName
            Catch excep As Exception
                LicenceFileName = Nothing
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                m_strLicenceFileName = Value
            Catch excep As Exception
            End Try
        End Set
    End Property

    Public Property BackupPath() As String
        Get
            BackupPath = m_strBackupPath
        End Get
        Set(ByVal Value As String)
            m_strBackupPath = Value
        End Set
    End Property

    ''' <summary>
    ''' The licence store extension without its dot, e.g. "gzd" (set per product by clsLicenceManager).
    ''' </summary>
    Public ReadOnly Property LicenceFileExtension() As String
        Get
            Return STR_LICSTORE_EXTENSION.TrimStart("."c)
        End Get
    End Property

    Public ReadOnly Property LicenceFileDriveLetter() As String
        Get
            Try
                LicenceFileDriveLetter = m_strLicenceFileDrive
            Catch excep As Exception
                LicenceFileDriveLetter = Nothing
            End Try
        End Get
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Init gives no sign of whether loading worked; GetSettingsFromRegistry's return value does.
    ''' </summary>
    Public Sub Init()

        Try
            GetSettingsFromRegistry()
        Catch excep As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates or opens the subkey under the given predefined root and closes the handle at once,
    ''' so the only effect is that the key exists afterwards.
    ''' </summary>
    Private Sub CreateNewKey(ByRef sNewKeyName As String, ByRef lPredefinedKey As Integer)

        Dim hNewKey As Integer   ' Handle to the new key.
        Dim RetVal As Integer    ' The return value of the RegCreateKeyEx()
        'function
        Dim excep As Exception

        Try
            RetVal = RegCreateKeyEx(lPredefinedKey, sNewKeyName, 0, vbNullString, 0, &H3F, 0, hNewKey, RetVal)

            ' Close the key.
            RegCloseKey(hNewKey)
        Catch excep
        End Try
    End Sub
    'Sets the value for a given key under the supplied sub key.
    Private Sub SetKeyValue(ByRef sKeyName As String, ByRef sValueName As String, ByRef vValueSetting As Object, ByRef lValueType As Integer)
        ' Opens the key under HKEY_LOCAL_MACHINE (&H80000002) with set-value access (2), writes
        ' through SetValueEx, then closes the handle.
        Dim lRetVal As Integer
        Dim hKey As Integer

        lRetVal = RegOpenKeyEx(&H80000002, sKeyName, 0, 2, hKey)
        lRetVal = SetValueEx(hKey, sValueName, lValueType, vValueSetting)
        RegCloseKey(hKey)

    End Sub

    ' Is called by private function SetKeyValue.
    Public Function SetValueEx(ByVal hKey As Integer, ByRef sValueName As String, ByRef lType As Integer, ByRef vValue As Object) As Integer
        ' Type 1 is REG_SZ and 4 is REG_DWORD; any other type writes nothing and returns 0.
        Dim lValue As Integer
        Dim sValue As String
        Dim lRetVal As Integer

        Select Case lType
            Case 1
                ' The string is sent with an explicit terminating null and its length counts that
                ' null, so "abc" is sent as 4 characters.
                sValue = vValue & vbNullChar
                lRetVal = RegSetValueExString(hKey, sValueName, 0, lType, sValue, Len(sValue))
            Case 4
                ' The Object value is converted implicitly to Integer and written as 4 bytes.
                lValue = vValue
                lRetVal = RegSetValueExLong(hKey, sValueName, 0, lType, lValue, 4)
        End Select
        SetValueEx = lRetVal
    End Function
    ''' <summary>
    ''' Reads a REG_SZ or REG_DWORD value into vValue in two calls: the first passes no buffer to
    ''' learn the type and size, the second reads the data. Returns 0 on success, the API's non-zero
    ''' code when a query fails, and -1 for any other type.
    ''' </summary>
    Public Function QueryValueEx(ByVal lhKey As Integer, ByVal szValueName As String, ByRef vValue As Object) As Integer
        Dim cch As Integer
        Dim lrc As Integer
        Dim lType As Integer
        Dim lValue As Integer
        Dim sValue As String
        Dim excep As Exception

        Try
            ' Determine the size and type of data to be read
            lrc = RegQueryValueExNULL(lhKey, szValueName, 0&, lType, 0&, cch)

            ' Raising error 5 jumps to the Catch, so the first query's non-zero code is returned
            ' and vValue is left untouched.
            If (lrc <> 0) Then Error 5

            Select Case lType
                ' For strings
                Case 1
                    ' The buffer is pre-filled with nulls to the reported size and cch - 1 drops
                    ' the final terminator; for a reported size of 4 the value keeps its first 3
                    ' characters.
                    sValue = New String(Chr(0), cch)
                    lrc = RegQueryValueExString(lhKey, szValueName, 0&, lType, sValue, cch)
                    If (lrc = 0) Then
                        vValue = Left$(sValue, cch - 1)
                    Else
                        vValue = CObj(Nothing)
                    End If
                    ' For DWORDS
                Case 4
                    lrc = RegQueryValueExLong(lhKey, szValueName, 0&, lType, lValue, cch)
                    If (lrc = 0) Then vValue = lValue
                Case Else
                    'all other data types not supported
                    lrc = -1
            End Select
        Catch excep

        End Try
        QueryValueEx = lrc

    End Function
    Private Sub Term()

        Try

        Catch excep As Exception
        End Try
    End Sub

    ' This function is called from cmdGetSettingsFromRegistryAndCreateLicStore_Click.
    Public Sub SaveSettingsInRegistry()
        Try
            Dim objLocalMachineKey As RegistryKey
            Dim xmlDoc As New XmlDocument

            ' First check if the settings file exists. If it doesn't then create the node and the relevant
            ' child nodes.
            Dim settingsFilePath As String = Path.GetDirectoryName(Application.ExecutablePath) & "\Licences\licenceSettings.config"

            Dim rootNode As XmlNode

            If File.Exists(settingsFilePath) = False Then
                ' Close releases the handle File.Create opens, so xmlDoc.Save can write to the
                ' same path below.
                File.Create(settingsFilePath).Close()

                ' We have no file. Create it.
                Dim root As XmlElement = xmlDoc.CreateElement("licenceSettings")

                Dim driveElement As XmlElement = xmlDoc.CreateElement("drive")
                Dim pathElement As XmlElement = xmlDoc.CreateElement("path")
                Dim fileNameElement As XmlElement = xmlDoc.CreateElement("fileName")
                Dim backupPathElement As XmlElement = xmlDoc.CreateElement("backupPath")
                Dim valueElement As XmlElement = xmlDoc.CreateElement("value")
                Dim creationInfoElement As XmlElement = xmlDoc.CreateElement("creationInfo")

                Dim requestCodeElement As XmlElement = xmlDoc.CreateElement("RequestCode")

                ' A node can have only one parent, so the first element gets valueElement itself
                ' and each later one a clone; appending the same node again would move it. The
                ' result is licenceSettings holding drive, path, fileName, backupPath,
                ' creationInfo and RequestCode, each with an empty value child.
                driveElement.AppendChild(valueElement)
                root.AppendChild(driveElement)

                pathElement.AppendChild(valueElement.Clone())
                root.AppendChild(pathElement)

                fileNameElement.AppendChild(valueElement.Clone())
                root.AppendChild(fileNameElement)

                backupPathElement.AppendChild(valueElement.Clone())
                root.AppendChild(backupPathElement)

                creationInfoElement.AppendChild(valueElement.Clone())
                root.AppendChild(creationInfoElement)

                requestCodeElement.AppendChild(valueElement.Clone)
                root.AppendChild(requestCodeElement)

                ' Save the node to disk.
                xmlDoc.AppendChild(root)
                xmlDoc.Save(settingsFilePath)

            End If

            ' Load in the settings file.
            xmlDoc.Load(settingsFilePath)

            ' Get a handle to the root node (used for setting the new values for this product and selecting
            ' the child nodes).
            rootNode = xmlDoc.SelectSingleNode("licenceSettings")

            ' Set the values for this product.
            rootNode("drive")("value").InnerText = m_strLicenceFileDrive
            ' The XmlNode indexer returns the first child with that name or Nothing, so a file
            ' lacking drive, path, fileName or backupPath throws here and ends in the message box.
            rootNode("path")("value").InnerText = m_strLicenceFileDirectory
            rootNode("fileName")("value").InnerText = m_strLicenceFileName
            rootNode("backupPath")("value").InnerText = m_strBackupPath
            ' creationInfo and RequestCode are set in their own Try blocks so a file written
            ' without those elements still gets its other values saved.
            Try
                rootNode("creationInfo")("value").InnerText = m_strCreationInfo
            Catch ex As Exception

            End Try

            Try
                rootNode("RequestCode")("value").InnerText = Me.RequestCode
            Catch ex As Exception

            End Try

            ' Same location as settingsFilePath.
            xmlDoc.Save(Path.GetDirectoryName(Application.ExecutablePath) & "\Licences\licenceSettings.config")

            ' Once the file holds the settings the fixed HKLM key is deleted, so a later load with
            ' that key name falls back to the file; DeleteSubKey throws if the key has subkeys,
            ' which the Catch reports.
            objLocalMachineKey = Registry.LocalMachine.OpenSubKey("Software\QUAVABEX Ltd.\LicenceManager")
            If objLocalMachineKey Is Nothing = False Then
                Registry.LocalMachine.DeleteSubKey("Software\QUAVABEX Ltd.\LicenceManager")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf + vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ' Called from SelectLicenceFile and cmdGetSettingsFromRegistryAndCreateLicStore_Click.
    Public Function GetSettingsFromRegistry() As Boolean
        ' Fills drive, directory, file name and backup path and returns whether that worked. An
        ' open registry key takes priority; without one the settings file is read, from a folder
        ' chosen by whether RegCallingApplication equals RegProductName. This flag, set below from
        ' the product name, selects the creation-info parsing and the reading of creationInfo and
        ' RequestCode.
        Dim isReceptionistOrPerspective As Boolean = False
        Dim objAppInstallPathKey As RegistryKey
        Try

            ' This code needs to be here in order to support the legacy way of storing settings
            ' for Perspectives. We can't do this on Perspective first install unless we were to
            ' rewrite the 2010 installer to use Installshield, so we do this here.
            If Me.Product.RegProductName = "QUAVOVEX Scheduler" Then
                ' For the scheduler product, an install folder that already holds a settings file
                ' forces the file branch even when the registry key exists; the space is removed
                ' from the product name in the subkey before lookup.
                Dim installDirectory As String = Me.Product.RegInstallPath()

                Dim subKey = Me.Product.RegParentFolderName + Me.Product.RegProductName + "\" + Me.Product.RegInstallFolderName
                Dim appInstallPath As String = GetProductInstallPathFromRegistry(subKey.Replace("QUAVOVEX Scheduler", "QUAVOVEXScheduler"), installDirectory)

                If String.IsNullOrEmpty(appInstallPath) = False AndAlso File.Exists(Path.Combine(appInstallPath, "Licences\licenceSettings.config")) Then
                    ' Skip over to the bottom where we should be able to get it.
                    objAppInstallPathKey = Nothing
                Else
                    objAppInstallPathKey = Registry.LocalMachine.OpenSubKey(m_strRegistryKey)
                End If

            Else
                ' An empty key (Perspective's) names no key, since OpenSubKey("") gives HKLM itself:
                ' its settings are in the file below.
                objAppInstallPathKey = If(m_strRegistryKey = "", Nothing, Registry.LocalMachine.OpenSubKey(m_strRegistryKey))
            End If

        Catch ex As Exception
            ' Any failure while choosing the key, including Product being Nothing, leaves no key,
            ' so the checks below decide.
            objAppInstallPathKey = Nothing
        End Try

        If Me.Product Is Nothing OrElse Me.Product.RegProductName = "" Then
            ' Without a product or registry name nothing can be located, so the fields stay
            ' unchanged.
            Return False
        End If

        If Me.Product.RegProductName.Contains("Perspective") Then
            isReceptionistOrPerspective = True
        End If

        If objAppInstallPathKey Is Nothing = False Then
            Try
                ' When the calling application is not the product, drive, directory and file name
                ' come straight from the three named registry values.
                If Me.Product.RegCallingApplication <> Me.Product.RegProductName Then
                    '
                    ' We are coming in from the LicenceManagerSettings tool
                    '
                    m_strLicenceFileDrive = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceDrive)
                    m_strLicenceFileDirectory = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceDirectory)
                    m_strLicenceFileName = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceFilename)
                Else
                    '
                    ' We are coming in from a legacy product.
                    '
                    If isReceptionistOrPerspective Then

                        Try
                            m_strLicenceCreationInfo = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegCreationInfo)
                        Catch ex As Exception
                            m_strLicenceCreationInfo = ""
                        End Try

                        ' Creation info containing "network" means the three separate values are
                        ' used; any other non-empty text is parsed as a path; empty text leaves
                        ' the fields unchanged.
                        If m_strLicenceCreationInfo.Trim() <> "" AndAlso m_strLicenceCreationInfo.Contains("network") Then
                            m_strLicenceFileDrive = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceDrive)
                            m_strLicenceFileDirectory = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceDirectory)
                            m_strLicenceFileName = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceFilename)
                        ElseIf m_strLicenceCreationInfo.Trim() <> "" Then
                            ' Text after " - " is taken as a full path: "x - C:\dir\sub\f.lic"
                            ' gives driveOriginalString "C:\dir\sub\f.lic", drive "C:", directory
                            ' "dir\sub" and file name "f.lic". Text without " - " makes IndexOf
                            ' return -1, Substring throws and the Catch returns False.
                            Dim driveOriginalString As String = m_strLicenceCreationInfo.Substring(m_strLicenceCreationInfo.IndexOf(" - "))

                            driveOriginalString = driveOriginalString.Substring(3)

                            ' This has the complete drive, path and filename.
                            m_strLicenceFileDrive = driveOriginalString.Substring(0, 2)

                            ' Substring(3) skips "C:\", and removing from the last backslash drops
                            ' the file name; for a root file such as "C:\f.lic" no backslash is
                            ' left, Remove(-1) throws and the result is False.
                            m_strLicenceFileDirectory = driveOriginalString.Substring(3)
                            m_strLicenceFileDirectory = m_strLicenceFileDirectory.Remove(m_strLicenceFileDirectory.LastIndexOf("\"))

                            m_strLicenceFileName = driveOriginalString.Substring(driveOriginalString.LastIndexOf("\"))
                            m_strLicenceFileName = m_strLicenceFileName.Trim("\")
                        End If
                    Else
                        ' Called from frmBrowseForLicenceFile.
                        m_strLicenceFileDrive = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceDrive)
                        m_strLicenceFileDirectory = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceDirectory)
                        m_strLicenceFileName = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegLicenceFilename)
                    End If
                End If
            Catch ex As Exception
                GetSettingsFromRegistry = False
                Exit Function
            End Try

            Try
                ' A missing backup value becomes "" rather than failing; this branch reports
                ' success even if the drive came back empty, unlike the file branch.
                m_strBackupPath = RegGetString(&H80000002, m_strRegistryKey, Me.Product.RegBackupPath)
            Catch ex As Exception
                m_strBackupPath = ""
            End Try
            GetSettingsFromRegistry = True
            Exit Function
        Else
            '
            ' Not in the registry. Try to find it on disk and populate it from there.
            '
            Try
                Dim xmlDoc As New XmlDocument

                Dim rootNode As XmlNode

                Dim settingsFileLocation As String = ""

                ' When called from another application, the file is found through the product's
                ' install path in the registry; the scheduler keeps it directly in Licences, other
                ' products in a subfolder named after the product.
                If Me.Product.RegCallingApplication <> Me.Product.RegProductName Then


                    Dim subKey = Me.Product.RegParentFolderName + Me.Product.RegProductName + "\" + Me.Product.RegInstallFolderName
                    Dim directoryName As String = Me.Product.RegInstallPath()
                    Dim appInstallPath As String = GetProductInstallPathFromRegistry(subKey.Replace("QUAVOVEX Scheduler", "QUAVOVEXScheduler"), directoryName)

                    ' We are coming from a config settings tool. Find the tool on disk.
                    If appInstallPath = "" Then Return False

                    If Me.Product.RegProductName = "QUAVOVEX Scheduler" Then
                        settingsFileLocation = Path.Combine(appInstallPath, "Licences\licenceSettings.config")
                    Else
                        settingsFileLocation = Path.Combine(appInstallPath, Me.Product.RegProductName + "\Licences\licenceSettings.config")
                    End If
                Else 'the app is requesting its config

                    ' A flagged product running itself uses the folder containing the registered
                    ' install path value; others use the folder of the running executable.
                    If (isReceptionistOrPerspective) Then 'the app is requesting its own Config info

                        Dim subKey = Me.Product.RegParentFolderName + Me.Product.RegInstallFolderName
                        Dim directoryName As String = Me.Product.RegInstallPath()
                        Dim appInstallPath As String = GetProductInstallPathFromRegistry(subKey.Replace("QUAVOVEX Perspective", "QUAVOVEXPerspective"), directoryName)

                        If appInstallPath = "" Then
                            settingsFileLocation = Path.GetDirectoryName(Application.ExecutablePath) & "\Licences\licenceSettings.config"
                        Else
                            appInstallPath = Path.GetDirectoryName(appInstallPath)
                            settingsFileLocation = Path.Combine(appInstallPath, "Licences\licenceSettings.config")
                        End If
                    Else
                        settingsFileLocation = Path.GetDirectoryName(Application.ExecutablePath) & "\Licences\licenceSettings.config"
                    End If
                End If

                ' No location or no file gives False without touching the fields.
                If (settingsFileLocation = "") Then
                    Return False
                Else
                    If File.Exists(settingsFileLocation) = False Then
                        Return False
                    End If
                End If

                xmlDoc.Load(settingsFileLocation)

                ' Get a handle to the root node (used for setting the new values for this product and
                '  selecting the child nodes).
                rootNode = xmlDoc.SelectSingleNode("licenceSettings")

                ' Set the values for this product.
                m_strLicenceFileDrive = rootNode("drive")("value").InnerText
                ' A missing element makes the indexer return Nothing and the outer Catch returns
                ' False; fields already assigned keep their new values.
                m_strLicenceFileDirectory = rootNode("path")("value").InnerText
                m_strLicenceFileName = rootNode("fileName")("value").InnerText
                m_strBackupPath = rootNode("backupPath")("value").InnerText

                Try
                    ' Read only for flagged products, each defaulting to "" when its element is
                    ' absent.
                    If isReceptionistOrPerspective Then
                        Try
                            m_strCreationInfo = rootNode("creationInfo")("value").InnerText
                        Catch ex As Exception
                            m_strCreationInfo = ""
                        End Try

                        Try
                            Me.RequestCode = rootNode("RequestCode")("value").InnerText
                        Catch ex As Exception
                            Me.RequestCode = ""
                        End Try

                    End If

                Catch ex As Exception

                End Try

                ' Test to see if there were any errors.
                If m_strLicenceFileDrive = "" Then
                    ' An empty drive counts as failure, since no usable path can be built from it.
                    GetSettingsFromRegistry = False
                    Exit Function
                End If
                GetSettingsFromRegistry = True
            Catch excep As Exception
                GetSettingsFromRegistry = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns "" instead of throwing when the value cannot be read; callers test for that empty
    ''' result.
    ''' </summary>
    Private Function GetProductInstallPathFromRegistry(ByVal strSubKey As String, ByVal subKeyValueName As String) As String
        Try
            GetProductInstallPathFromRegistry = RegGetString(&H80000002, strSubKey, subKeyValueName)
        Catch excep As Exception
            GetProductInstallPathFromRegistry = ""
        End Try
    End Function

    ' This function is private from v2.0 of the Licence Manager as the API code now resides in the Licence Manager project.
    Friend Function ParseLicenceFilePath(ByRef strFullPathToFile As String) As String

        ' Splits a full path into drive, directory and file name fields. The argument is first
        ' replaced by ConvertToUNC's result, which overwrites the caller's variable because it is
        ' ByRef.
        Dim intFirstSeperator As Short
        Dim intLastSeperator As Short
        Dim excep As Exception

        Try
            strFullPathToFile = ConvertToUNC(strFullPathToFile)

            intFirstSeperator = 3

            ' For "\\server\share\dir\f.lic" the loop moves intFirstSeperator from 3 to 9, then
            ' 15, so the drive is "\\server\share"; the last separator is at 19, giving file
            ' "f.lic" and directory Mid(16, 3) = "dir". For "C:\dir\f.lic" the drive is "C:" and
            ' the directory "dir"; for "C:\f.lic" the first and last separators are both 3, so the
            ' directory is "".
            If Left$(strFullPathToFile, 2) = "\\" Then
                ' Remove the leading seperators.
                Dim i As Short
                For i = 1 To 2
                    intFirstSeperator = InStr((intFirstSeperator + 1), strFullPathToFile, "\")
                Next
                m_strLicenceFileDrive = Left$(strFullPathToFile, intFirstSeperator - 1)
            Else
                ' Assume percentage sign notation (e.g. %SystemDrive% or some such).
                intFirstSeperator = 3
                m_strLicenceFileDrive = Left$(strFullPathToFile, 2)
            End If
            ' Start at the end of the string to find the last \.
            intLastSeperator = InStrRev(strFullPathToFile, "\")

            ' Isolate the file component of the path.
            m_strLicenceFileName = Mid$(strFullPathToFile, intLastSeperator + 1, Len(strFullPathToFile))

            ' Make sure that the file is in the root directory of the chosen drive, otherwise isolate
            ' the enclosing directory of the file.
            If intFirstSeperator = intLastSeperator Then
                m_strLicenceFileDirectory = ""
            Else
                m_strLicenceFileDirectory = Mid$(strFullPathToFile, intFirstSeperator + 1, intLastSeperator - 1 - intFirstSeperator)
            End If
        Catch excep
        End Try
    End Function

    Private Function BuildPath() As String

        Dim excep As Exception

        Try
            ' A VB string compared with Nothing is also equal when empty, so an empty directory
            ' gives "C:\f.lic" rather than "C:\\f.lic"; drive "C:", directory "dir" and name
            ' "f.lic" give "C:\dir\f.lic".
            If m_strLicenceFileDirectory = Nothing Then
                BuildPath = m_strLicenceFileDrive & "\" & m_strLicenceFileName
            Else
                BuildPath = m_strLicenceFileDrive & "\" & m_strLicenceFileDirectory & "\" & m_strLicenceFileName
            End If
        Catch excep
            BuildPath = Nothing
        End Try
    End Function

    Private Sub Class_Initialize_Renamed()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()

        Term()
    End Sub

    ' Used in:
    '     cmdSelectLicenceFile_Click
    Friend Function LicenceFileExists() As Boolean
        Dim strTemp As String

        LicenceFileExists = False

        ' Dir returns the bare file name when the built path names an existing file and ""
        ' otherwise, so comparing it with m_strLicenceFileName decides existence; a mismatch
        ' raises CreateNewLicenceFile before returning False.
        strTemp = Dir(LicenceFilePath(), FileAttribute.Normal)

        If strTemp <> m_strLicenceFileName Then
            RaiseEvent CreateNewLicenceFile()
            LicenceFileExists = False
        Else
            LicenceFileExists = True
        End If
    End Function

    Public Function ReturnHostComputerId(ByVal path As String) As String
        Return HardDriveSerial(path)
    End Function

#End Region

End Class
