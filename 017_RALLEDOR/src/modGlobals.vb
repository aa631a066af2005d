' Classifies documents by their file extension, finds installed product executables through
' machine-wide registry keys, starts programs, web pages and Explorer, and keeps per-user settings
' and a most-recently-used file list under one fixed current-user registry root. The three
' classifiers lowercase the last extension and compare it with the same private constants, so they
' agree on which extensions form each family. GetProductExePath sends each product type to one of
' three private lookups, and each lookup returns an empty string instead of throwing. The MRU
' routines work only through GetKeyValue and SetKeyValue: AddItemToMRU reads the list with
' ReturnMRUCollection, puts the new path first, drops duplicates and missing files, then rewrites
' the numbered values with SaveMRUToRegistry.
Imports System.IO

Module modGlobals

    'spec file extensions
    Private Const EXT_SPEC As String = ".spec"
    Private Const EXT_OS_SPEC As String = ".stdspec"
    Private Const EXT_ES_SPEC As String = ".esspec"
    Private Const EXT_ES_OS_SPEC As String = ".esstdspec"
    Private Const EXT_L_SPEC As String = ".lspec"
    Private Const EXT_L_OS_SPEC As String = ".lstdspec"

    'scheduler file extensions
    Private Const EXT_SCHED_SDL As String = ".sdl"
    Private Const EXT_SCHED_PLM As String = ".plm"

    'prelims file extensions
    Private Const EXT_PRLM As String = ".prlm"
    Private Const EXT_OS_PRLM As String = ".stdprlm"
    Private Const EXT_ES_PRLM As String = ".esprlm"
    Private Const EXT_ES_OS_PRLM As String = ".esstdprlm"
    Private Const EXT_L_PRLM As String = ".lprlm"
    Private Const EXT_L_OS_PRLM As String = ".lstdprlm"

    ''' <summary>
    ''' Codes passed as lValueType to SetKeyValue; they are cast straight to RegistryValueKind,
    ''' where 1 is String and 4 is DWord, so they must keep these values.
    ''' </summary>
    Public Const REG_SZ As Long = 1
    Public Const REG_DWORD As Long = 4

    Private Const CONST_REG_ROOT As String = "Software\QUAVABEX Ltd.\QUAVOVEX Tools\QUAVOVEX Viewer\UserSettings\"

    ''decrypt key for accessreports file(s)
    Private Const AR_WEB_KEY As String = "" 'base64 encoded

    ''SpecData key
    Private Const SPECDATA_PWD As String = "" 'base64 encoded

    'Reg locations for QUAVOVEX Products' Paths settings
    Private Const REGLOC_PATHS As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\{0}\Paths"
    Private Const REGLOC_INSTALL As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\{0}\Install"
    Private Const REGNAME_STANDALONE_EXE_DIR As String = "Standalone Exe Dir"
    Private Const REGNAME_INSTALL_LOCATION As String = "InstallLocation"

    Private Const REGLOC_SCHED_INSTALLATION As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEXScheduler\Installation"
    Private Const REGNAME_SCHED_INSTALLPATH As String = "InstallPath"

    Private Const REGLOC_CA_INSTALLATION As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Contract Administrator\Install"
    Private Const REGNAME_CA_INSTALLPATH As String = "InstallLocation"

    ''' <summary>
    ''' Values run without gaps from 0 to 59, and each member is used by its number, so inserting or
    ''' reordering a member shifts the number of every member after it.
    ''' </summary>
    Friend Enum ImageIndexes
        Admin = 0
        SchedFolderClose = 1
        SchedFolderNoChildren = 2
        SchedFolderOpen = 3
        Blank = 4
        CA_JobData = 5
        ConstructionSmall = 6
        EsQuavovexPrlm = 7
        EsQuavovexSched = 8
        EsQuavovexSpec = 9
        EsPrlm = 10
        EsRef = 11
        EsSpec = 12
        EsStdPrlm = 13
        EsStdSpec = 14
        LQuavovexPrlm = 15
        LQuavovexSpec = 16
        LPrlm = 17
        LSpec = 18
        LStdPrlm = 19
        LStdSpec = 20
        QuavovexPrlm = 21
        QuavovexSpec = 22
        SchedPlm = 23
        Prlm = 24
        Sched = 25
        Spec = 26
        StdPrlm = 27
        StdSpec = 28
        TitlePage = 29
        EsQuavovexSchedOpenFolder = 30
        EsQuavovexSchedFolder = 31
        SchedPrelimFolderClose = 32
        SchedPrelimFolderNoChildren = 33
        SchedPrelimFolderOpen = 34
        MidPie0 = 35
        MidPie1 = 36
        MidPie2 = 37
        MidPie3 = 38
        MidPie4 = 39
        MidPie5 = 40
        MidPie6 = 41
        MidPie7 = 42
        MidPie8 = 43
        PrelimPie = 44
        SignedOffMid = 45
        SignedOffSmall = 46
        SmPie0 = 47
        SmPie1 = 48
        SmPie2 = 49
        SmPie3 = 50
        SmPie4 = 51
        SmPie5 = 52
        SmPie6 = 53
        SmPie7 = 54
        SmPie8 = 55
        User = 56
        Exclude = 57
        Pending = 58
        Include = 59
    End Enum

    Friend Enum FileTypes
        Unknown = 0
        Specifier = 1
        Scheduler = 2
    End Enum

    ''' <summary>
    ''' Result of GetSpecType; NotSpecFile covers scheduler files, unknown extensions and names that
    ''' cannot be parsed.
    ''' </summary>
    Friend Enum SpecFileTypes
        Building = 0
        Landscape = 1
        ES = 2
        NotSpecFile = 3
    End Enum

    Friend Enum SchedFileTypes
        Scheduler = 0
        Preliminaries = 1
        NotSchedFile = 2
    End Enum

    ''' <summary>
    ''' FileInfo.Extension gives the text from the last dot, dot included, and it is lowercased, so
    ''' "Job.ESSPEC" becomes ".esspec" and gives Specifier. A name with no dot gives "" and Unknown.
    ''' The file does not have to exist, and a malformed path makes FileInfo throw, which is caught
    ''' and also gives Unknown.
    ''' </summary>
    Friend Function GetDocType(ByVal strFileName As String) As FileTypes
        Try
            Dim oInfo As New System.IO.FileInfo(strFileName)
            Dim sExt As String
            sExt = oInfo.Extension.ToLower
            Select Case sExt
                Case EXT_SPEC, EXT_ES_OS_SPEC, EXT_ES_SPEC, EXT_L_OS_SPEC, EXT_L_SPEC, EXT_OS_SPEC, _
                    EXT_PRLM, EXT_OS_PRLM, EXT_ES_PRLM, EXT_ES_OS_PRLM, EXT_L_PRLM, EXT_L_OS_PRLM
                    Return FileTypes.Specifier
                Case EXT_SCHED_SDL, EXT_SCHED_PLM
                    Return FileTypes.Scheduler
                Case Else
                    Return FileTypes.Unknown
            End Select
        Catch ex As Exception
            Return FileTypes.Unknown
        End Try
    End Function

    ''' <summary>
    ''' Groups the specifier extensions by family: the plain ones, the "es" prefixed ones and the
    ''' "l" prefixed ones, each with a "std" variant and a prelims form, so ".lstdprlm" gives
    ''' Landscape. Scheduler extensions give NotSpecFile.
    ''' </summary>
    Friend Function GetSpecType(ByVal strFileName As String) As SpecFileTypes
        Try
            Dim oInfo As New System.IO.FileInfo(strFileName)
            Dim sExt As String
            sExt = oInfo.Extension.ToLower
            Select Case sExt
                Case EXT_SPEC, EXT_OS_SPEC, EXT_PRLM, EXT_OS_PRLM
                    Return SpecFileTypes.Building
                Case EXT_ES_OS_SPEC, EXT_ES_SPEC, EXT_ES_PRLM, EXT_ES_OS_PRLM
                    Return SpecFileTypes.ES
                Case EXT_L_OS_SPEC, EXT_L_SPEC, EXT_L_PRLM, EXT_L_OS_PRLM
                    Return SpecFileTypes.Landscape
                Case Else
                    Return SpecFileTypes.NotSpecFile
            End Select
        Catch ex As Exception
            Return SpecFileTypes.NotSpecFile
        End Try
    End Function

    ''' <summary>
    ''' Only the two scheduler extensions are recognised: ".sdl" gives Scheduler and ".plm" gives
    ''' Preliminaries.
    ''' </summary>
    Friend Function GetSchedType(ByVal strFileName As String) As SchedFileTypes
        Try
            Dim oInfo As New System.IO.FileInfo(strFileName)
            Dim sExt As String
            sExt = oInfo.Extension.ToLower
            Select Case sExt
                Case EXT_SCHED_SDL
                    Return SchedFileTypes.Scheduler
                Case EXT_SCHED_PLM
                    Return SchedFileTypes.Preliminaries
                Case Else
                    Return SchedFileTypes.NotSchedFile
            End Select
        Catch ex As Exception
            Return SchedFileTypes.NotSchedFile
        End Try
    End Function

    ''' <summary>
    ''' Decodes the base64 constant to bytes and reads them as ASCII text; a constant that is not
    ''' valid base64 makes Convert throw FormatException, which is not caught here.
    ''' </summary>
    Friend Function GetArWebKey() As String
        Return System.Text.Encoding.ASCII.GetString(Convert.FromBase64String(AR_WEB_KEY))
    End Function

    ''' <summary>
    ''' Uses the same base64-then-ASCII decoding as GetArWebKey, applied to the SpecData constant.
    ''' </summary>
    Friend Function GetSpecDataPwd() As String
        Return System.Text.Encoding.ASCII.GetString(Convert.FromBase64String(SPECDATA_PWD))
    End Function

    ''' <summary>
    ''' LaunchProductWebSite passes a web address as strFilename, so this depends on Process.Start
    ''' opening the target through the shell. Any start failure returns False, and the exception
    ''' text is shown in a warning box unless bSupressErrorMessage is True.
    ''' </summary>
    Public Function LaunchExternalApp(ByVal strFilename As String, Optional ByVal strArguments As String = "", _
                                        Optional ByVal bSupressErrorMessage As Boolean = False) As Boolean
        Try
            Process.Start(strFilename, strArguments)
            Return True
        Catch ex As Exception
            If bSupressErrorMessage = False Then
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns "" for an unlisted product type or for any failure, so callers test for an empty
    ''' path instead of catching exceptions.
    ''' </summary>
    Public Function GetProductExePath(ByVal objProduct As clsQUAVOVEXDocument.ProductTypes) As String
        'Purpose:   Calls required procedure to retrieve the path to the executable
        '           of the specified QUAVOVEX product

        Try
            Select Case objProduct
                Case clsQUAVOVEXDocument.ProductTypes.Building, _
                    clsQUAVOVEXDocument.ProductTypes.EngineeringServices, _
                    clsQUAVOVEXDocument.ProductTypes.Landscape
                    Return GetSpecifierProductExePath(objProduct)

                Case clsQUAVOVEXDocument.ProductTypes.Scheduler, _
                    clsQUAVOVEXDocument.ProductTypes.SchedulerPrelims
                    Return GetSchedulerProductExePath(objProduct)

                Case clsQUAVOVEXDocument.ProductTypes.CA
                    Return GetCAProductExePath(objProduct)

                Case Else
                    Return ""

            End Select

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Fills the product's folder name into REGLOC_INSTALL, reads InstallLocation read-only under
    ''' HKEY_LOCAL_MACHINE, and treats that value as the full path of the executable itself.
    ''' </summary>
    Private Function GetSpecifierProductExePath(ByVal objProduct As clsQUAVOVEXDocument.ProductTypes)
        'Purpose:   Returns the path to the executable of the specified QUAVOVEX product

        Dim strVolString As String
        Select Case objProduct
            Case clsQUAVOVEXDocument.ProductTypes.Building
                strVolString = String.Format(REGLOC_INSTALL, "QUAVOVEX Building")
            Case clsQUAVOVEXDocument.ProductTypes.EngineeringServices
                strVolString = String.Format(REGLOC_INSTALL, "Engineering Services")
            Case clsQUAVOVEXDocument.ProductTypes.Landscape
                strVolString = String.Format(REGLOC_INSTALL, "QUAVOVEX Landscape")
            Case Else
                strVolString = ""
        End Select

        Dim strExePath As String

        If strVolString <> "" Then
            Try
                ' If the key is absent, OpenSubKey returns Nothing and the GetValue call throws
                ' NullReferenceException, which the Catch turns into "".
                Using objKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(strVolString, False)
                    strExePath = CStr(objKey.GetValue(REGNAME_INSTALL_LOCATION))
                End Using
                ' A value that names a folder and not a file also fails File.Exists, so only a
                ' path to an existing file is returned.
                If File.Exists(strExePath) = False Then strExePath = ""

            Catch ex As Exception
                strExePath = ""
            End Try
        Else
            strExePath = ""
        End If

        Return strExePath

    End Function

    ''' <summary>
    ''' Both scheduler products read the same install key and differ only in the executable name
    ''' appended to the stored folder.
    ''' </summary>
    Private Function GetSchedulerProductExePath(ByVal objProduct As clsQUAVOVEXDocument.ProductTypes)
        'Purpose:   Returns the path to the executable of the specified QUAVOVEX product
        '           ie Scheduler or Prelims

        Dim strVolString As String
        Dim strExePath As String
        Dim strExe As String

        Select Case objProduct
            Case clsQUAVOVEXDocument.ProductTypes.Scheduler
                strVolString = modGlobals.REGLOC_SCHED_INSTALLATION
                strExe = "Scheduler.exe"
            Case clsQUAVOVEXDocument.ProductTypes.SchedulerPrelims
                strVolString = modGlobals.REGLOC_SCHED_INSTALLATION
                strExe = "Prelims.exe"
            Case Else
                strVolString = ""
                strExe = ""
        End Select

        If strVolString <> "" Then
            Try
                Using objKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(strVolString, False)
                    ' The name is appended with no separator, so the stored folder must end in a
                    ' backslash: "C:\Apps\Sched\" gives "C:\Apps\Sched\Prelims.exe". Without the
                    ' backslash, the File.Exists test below fails and "" is returned.
                    strExePath = CStr(objKey.GetValue(modGlobals.REGNAME_SCHED_INSTALLPATH)) & strExe
                End Using
                If File.Exists(strExePath) = False Then strExePath = ""

            Catch ex As Exception
                strExePath = ""
            End Try
        Else
            strExePath = ""
        End If

        Return strExePath

    End Function

    ''' <summary>
    ''' objProduct is not consulted; every call reads the same key and appends the same relative
    ''' path, which puts the executable in a subfolder below the stored install location.
    ''' </summary>
    Private Function GetCAProductExePath(ByVal objProduct As clsQUAVOVEXDocument.ProductTypes)
        'Purpose:   Returns the path to the executable of the QUAVOVEX Contract 
        '           Administrator

        Dim strVolString As String
        Dim strExePath As String
        Dim strExe As String

        strVolString = modGlobals.REGLOC_CA_INSTALLATION
        strExe = "QUAVOVEX Contract Administrator\QUAVOVEXContractAdministrator.exe"

        Try
            Using objKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(strVolString, False)
                ' As in the scheduler lookup, the stored location must end in a backslash for the
                ' concatenated path to pass File.Exists.
                strExePath = CStr(objKey.GetValue(modGlobals.REGNAME_CA_INSTALLPATH)) & strExe
            End Using
            If File.Exists(strExePath) = False Then strExePath = ""

        Catch ex As Exception
            strExePath = ""
        End Try

        Return strExePath

    End Function

    ''' <summary>
    ''' Fills a product name into the {0} placeholder of the address template, and both scheduler
    ''' kinds share "Scheduler". An unlisted product leaves an empty address and nothing is started.
    ''' Launch errors are shown to the user because LaunchExternalApp is called with its defaults.
    ''' </summary>
    Public Sub LaunchProductWebSite(ByVal objProduct As clsQUAVOVEXDocument.ProductTypes)

        Dim strURL As String = "http://www.quavovex.example/subscriber/logs/guidanceprocess.asp?productfrom=QUAVOVEXTools&pageto=quavovex{0}Marketing"

        Select Case objProduct
            Case clsQUAVOVEXDocument.ProductTypes.Building
                strURL = String.Format(strURL, "Building")
            Case clsQUAVOVEXDocument.ProductTypes.EngineeringServices
                strURL = String.Format(strURL, "ES")
            Case clsQUAVOVEXDocument.ProductTypes.Landscape
                strURL = String.Format(strURL, "Landscape")
            Case clsQUAVOVEXDocument.ProductTypes.Scheduler, _
                 clsQUAVOVEXDocument.ProductTypes.SchedulerPrelims
                strURL = String.Format(strURL, "Scheduler")
            Case clsQUAVOVEXDocument.ProductTypes.CA
                strURL = String.Format(strURL, "CA")
            Case Else
                strURL = ""
        End Select

        If strURL <> "" Then
            LaunchExternalApp(strURL)
        End If

    End Sub

    ''' <summary>
    ''' For a directory, Explorer simply opens it; for a file, the "/select," switch makes Explorer
    ''' open the parent folder with the file highlighted. The path is wrapped in quotes so that
    ''' spaces survive. Returns False if the attributes cannot be read or explorer.exe fails to
    ''' start.
    ''' </summary>
    Public Function ShowFileInWindowsExplorer(ByVal strFileName As String) As Boolean
        Dim strCmdArg As String
        Try
            Dim oInfo As New System.IO.FileInfo(strFileName)
            If (oInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then
                strCmdArg = ""
            Else
                strCmdArg = "/select,"
            End If
            ' UseShellExecute is False, so explorer.exe is started directly as a process and not
            ' through shell association.
            Process.Start(New ProcessStartInfo With {.FileName = "explorer.exe", .Arguments = strCmdArg & """" & strFileName & """", .Verb = "OPEN", .WindowStyle = ProcessWindowStyle.Hidden, .UseShellExecute = False})
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Queries WMI's Win32_LogicalDisk by device id. The caller passes a bare letter and the colon
    ''' is added here, so "D" becomes deviceid="D:", and an empty or missing letter defaults to C.
    ''' Any failure, such as a drive that does not exist, returns the fixed fallback text instead of
    ''' throwing.
    ''' </summary>
    Public Function GetVolumeSerial(Optional ByVal strDriveLetter As String = "") As String
        Try
            If strDriveLetter = "" OrElse strDriveLetter Is Nothing Then strDriveLetter = "C"
            Dim obj As Management.ManagementObject = New Management.ManagementObject("win32_logicaldisk.deviceid=""" & strDriveLetter & ":""")
            obj.Get()
            Return obj("VolumeSerialNumber").ToString
        Catch ex As Exception
            Return "NoVolSerialNumber"
        End Try
    End Function

    Public Function GetProductVersionNumber() As Version
        Dim strProdVersion As String = Application.ProductVersion.Replace(", ", ".")
        Dim v As Version
        Try
            v = New Version(strProdVersion)
        Catch ex As Exception
            v = New Version(1, 0, 0, 0)
        End Try

        Return v
    End Function

#Region "Registry Functions"

    ''' <summary>
    ''' Relative root under HKEY_CURRENT_USER (or HKEY_LOCAL_MACHINE in GetKeyValue) for every
    ''' settings key; the constant already ends in a backslash.
    ''' </summary>
    Friend ReadOnly Property Registry_Root() As String
        Get
            Return CONST_REG_ROOT
        End Get
    End Property

    ''' <summary>
    ''' CreateSubKey opens the key if it already exists, so repeated calls are harmless; the
    ''' returned key is not kept.
    ''' </summary>
    Public Sub CreateNewKey(ByVal sNewKeyName As String)
        Dim rgKey As Microsoft.Win32.RegistryKey
        rgKey = My.Computer.Registry.CurrentUser
        rgKey.CreateSubKey(Registry_Root & "\" & sNewKeyName)
        rgKey.Close()
    End Sub

    ''' <summary>
    ''' Only REG_SZ and REG_DWORD are written, and any other lValueType is silently ignored.
    ''' Registry.SetValue creates missing keys itself, so CreateNewKey does not have to be called
    ''' first.
    ''' </summary>
    Public Sub SetKeyValue(ByVal sKeyName As String, ByVal sValueName As String, ByVal vValueSetting As Object, ByVal lValueType As Long)
        Dim strKey As String
        strKey = "HKEY_CURRENT_USER\" & Registry_Root & "\"
        strKey = strKey & sKeyName
        ' A string value is stored as its text (Mono's registry refuses a number as REG_SZ).
        If lValueType = REG_SZ Then vValueSetting = CStr(vValueSetting)
        If lValueType = REG_SZ Or lValueType = REG_DWORD Then _
            My.Computer.Registry.SetValue(strKey, sValueName, vValueSetting, CType(lValueType, Microsoft.Win32.RegistryValueKind))
    End Sub

    ''' <summary>
    ''' With bLocalMachine set, the same relative root is read under HKEY_LOCAL_MACHINE.
    ''' Registry.GetValue returns Nothing when the key or the value is absent, and no exception is
    ''' caught here.
    ''' </summary>
    Public Function GetKeyValue(ByVal sKeyName As String, ByVal sValueName As String, Optional ByVal bLocalMachine As Boolean = False) As Object
        Dim strKey As String
        If bLocalMachine = False Then
            strKey = "HKEY_CURRENT_USER\" & Registry_Root & "\"
        Else
            strKey = "HKEY_LOCAL_MACHINE\" & Registry_Root & "\"
        End If

        strKey = strKey & sKeyName
        Return My.Computer.Registry.GetValue(strKey, sValueName, Nothing)

    End Function

#End Region

#Region "MRU Collection"

    ''' <summary>
    ''' intMaxNo is clamped to the range 1 to 5, so a request for 8 reads only the values named "1"
    ''' to "5". The list returns entries in value order, which is most recent first.
    ''' </summary>
    Public Function ReturnMRUCollection(ByVal intMaxNo As Integer, ByVal strKeyName As String) As ArrayList
        'Summary:   Returns the MRUs in a collection form
        'Arguments: the maximum no of MRUs to include
        '           the registry key for the MRUs
        'Returns:   an collection of the MRUs

        'Initialise the return value
        Dim alMRUFiles As New ArrayList

        'Sanity check
        If intMaxNo > 5 Then intMaxNo = 5 Else If intMaxNo < 1 Then intMaxNo = 1

        'Declare variables
        Dim strFileName As String
        Dim i As Integer

        'Get the registry values and add the strings to the collection
        For i = 1 To intMaxNo
            ' A missing value comes back as Nothing, which VB compares equal to "", so it is
            ' skipped together with paths whose file no longer exists. The list closes up the
            ' gaps: 1=A, 2=(deleted file), 3=C gives [A, C].
            strFileName = GetKeyValue(strKeyName, CStr(i), False)
            If strFileName <> "" AndAlso My.Computer.FileSystem.FileExists(strFileName) Then
                alMRUFiles.Add(strFileName)
            End If
        Next

        Return alMRUFiles

    End Function

    ''' <summary>
    ''' Example with intMaxNo 4, a stored list of A, B, C, D, and C being added. The output starts
    ''' as [C] with the count at 1. A and B bring the count to 3, C is skipped as a duplicate, and D
    ''' brings the count to 4 and ends the loop. The saved order is C, A, B, D.
    ''' </summary>
    Public Sub AddItemToMRU(ByVal strFilePath As String, ByVal intMaxNo As Integer, ByVal strKeyName As String)
        'Summary:   Adds a string to the start of the MRUs
        'Purpose:   Procedure that maintains the MRU list.
        'Arguments: the file to add to the MRU
        '           the maximum no of MRUs
        '           the registry key for the MRUs

        'Declare the variable that will be saved to the registry
        Dim alOutput As New ArrayList
        'Get the current MRUs
        Dim alInput As ArrayList = ReturnMRUCollection(intMaxNo, strKeyName)

        'Add new file to top of saved collection
        alOutput.Add(strFilePath)

        'Initialise a FileInfo object for the file being added to the MRU
        Dim fiFileBeingAdded As New System.IO.FileInfo(strFilePath)
        'Declare variable
        Dim fiCurrentMRUItem As System.IO.FileInfo
        'Initialise the counter with 1 for the file being added
        Dim intCount As Integer = 1
        'Declare variable
        Dim strMRU As String

        'Loop through the current MRUs
        For Each strMRU In alInput
            ' Comparing FullName resolves relative paths before matching, but String.Equals is
            ' case-sensitive, so the same file spelled in a different case is not treated as a
            ' duplicate.
            fiCurrentMRUItem = New System.IO.FileInfo(strMRU)
            'If the current MRU in the loop exists and is not the file to add then
            If fiCurrentMRUItem.Exists AndAlso _
                    fiFileBeingAdded.FullName.Equals(fiCurrentMRUItem.FullName) = False Then
                'add the current MRU to the return collection
                alOutput.Add(strMRU)
                'Increment the counter variable
                intCount += 1
                'if the maximum number of MRU have been added then exit the loop
                If intCount >= intMaxNo Then Exit For
            End If
            fiCurrentMRUItem = Nothing
        Next
        'save the collection to the registry
        SaveMRUToRegistry(alOutput, intMaxNo, strKeyName)

    End Sub

    ''' <summary>
    ''' Writes item i as the value named i, which matches the names ReturnMRUCollection reads, so
    ''' list order becomes value order.
    ''' </summary>
    Public Sub SaveMRUToRegistry(ByVal alMRU As ArrayList, ByVal intMaxNo As Integer, ByVal strKeyName As String)
        'Summary:   Saves the collection of MRUs to the registry.
        'Arguments: the collection of MRUs
        '           the maximum no of MRUs
        '           the registry key for the MRUs

        'Declare variables.
        Dim intLoop As Integer

        'Loop through the collection of MRUs adding each one to the registry.
        For intLoop = 1 To alMRU.Count
            ' intLoop - 1 is needed because the ArrayList is zero-based while the value names
            ' start at "1".
            Call SetKeyValue(strKeyName, intLoop.ToString, alMRU.Item(intLoop - 1), REG_SZ)
        Next

    End Sub

#End Region

End Module
