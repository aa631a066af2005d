' Maps document file extensions to document kinds and starts the matching desktop application at a
' given group, section and clause. Each application is found through a HKEY_LOCAL_MACHINE install
' entry, and a viewer is used when no dedicated application is found. The module also validates an
' XML file against an in-memory XSD and formats display strings according to a global
' annotation-format option. It keeps per-user settings and a most-recently-used file list under
' one HKEY_CURRENT_USER root. GetDocType and GetSpecType decide which launch branch and install
' key are used, and LoadOptionsFromReg must run before FormatDisplayString for the chosen format
' to apply. AddItemToMRU reads the list through ReturnMRUCollection and rewrites it through
' SaveMRUToRegistry and SetKeyValue.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.Schema
Imports Microsoft.Win32
Imports System.Reflection

Module modAnnot

#Region "Constants"
    ''' <summary>
    ''' Each spec extension has a standard variant carrying "std". GetSpecType tells the building,
    ''' ES and landscape prefixes apart, while GetDocType treats all of them, and all the prlm
    ''' variants below, as Specifier documents.
    ''' </summary>
    Private Const EXT_SPEC = ".spec"
    Private Const EXT_OS_SPEC = ".stdspec"

    Private Const EXT_ES_SPEC = ".esspec"
    Private Const EXT_ES_OS_SPEC = ".esstdspec"

    Private Const EXT_L_SPEC = ".lspec"
    Private Const EXT_L_OS_SPEC = ".lstdspec"

    ''' <summary>
    ''' GetDocType maps both schedule extensions to Scheduler, while GetSchedType separates .sdl
    ''' (Scheduler) from .plm (Preliminaries).
    ''' </summary>
    Private Const EXT_SCHED_SDL = ".sdl"
    Private Const EXT_SCHED_PLM = ".plm"

    Private Const EXT_PRLM = ".prlm"
    Private Const EXT_OS_PRLM = ".stdprlm"
    Private Const EXT_ES_PRLM = ".esprlm"
    Private Const EXT_ES_OS_PRLM = ".esstdprlm"
    Private Const EXT_L_PRLM = ".lprlm"
    Private Const EXT_L_OS_PRLM = ".lstdprlm"

    Private Const EXT_COST_TRACKING_SDLX = ".sdlx"

    Private Const EXT_QUAVOVEX_CREATE_SPEX = ".spex"

    ''' <summary>
    ''' These numbers equal the RegistryValueKind values String and DWord, which is what lets
    ''' SetKeyValue cast lValueType straight to that enum.
    ''' </summary>
    Public Const REG_SZ As Long = 1
    Public Const REG_DWORD As Long = 4

    'used everywhere so moved to one place to save updating everything when future versions are released
    Private Const CONST_REG_ROOT As String = "Software\QUAVABEX Ltd.\QUAVOVEX Tools\QUAVOVEX Annotator\UserSettings\"

    ''' <summary>
    ''' Read by FormatDisplayString and set by LoadOptionsFromReg; until that runs it holds 0,
    ''' NotSet, so strings pass through unchanged.
    ''' </summary>
    Public g_enOptionAnnotationFormat As enOptionAnnotationFormat

#End Region

#Region "Enums"

    Friend Enum FileTypes
        Unknown = 0
        Specifier = 1
        Scheduler = 2
        CostTracking = 3
        QUAVOVEXCreate = 4
    End Enum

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

    Friend Enum ImageIndexes
        '0-based
        Admin = 0
        SchedFolderClose = 1
        SchedFolderNoChildren = 2
        SchedFolderOpen = 3
        ConstructionSmall = 4
        EsQuavovexPrlm = 5
        EsQuavovexSched = 6
        EsQuavovexSpec = 7
        EsPrlm = 8
        EsRef = 9
        EsSpec = 10
        EsStdPrlm = 11
        EsStdSpec = 12
        LQuavovexPrlm = 13
        LQuavovexSpec = 14
        LPrlm = 15
        LSpec = 16
        LStdPrlm = 17
        LStdSpec = 18
        QuavovexPrlm = 19
        QuavovexSpec = 20
        Prlm = 21
        Spec = 22
        StdPrlm = 23
        StdSpec = 24
        EsQuavovexSchedOpenFolder = 25
        EsQuavovexSchedFolder = 26
        SchedPrelimFolderClose = 27
        SchedPrelimFolderNoChildren = 28
        SchedPrelimFolderOpen = 29
        MidPie0 = 30
        MidPie1 = 31
        MidPie2 = 32
        MidPie3 = 33
        MidPie4 = 34
        MidPie5 = 35
        MidPie6 = 36
        MidPie7 = 37
        MidPie8 = 38
        PrelimPie = 39
        SchedPlm = 40
        Sched = 41
        SignedOffMid = 42
        SignedOffSmall = 43
        SmPie0 = 44
        SmPie1 = 45
        SmPie2 = 46
        SmPie3 = 47
        SmPie4 = 48
        SmPie5 = 49
        SmPie6 = 50
        SmPie7 = 51
        SmPie8 = 52
        User = 53
        Blank = 54
        Pending = 55
        Exclude = 56
        Include = 57
        TitlePage = 58
        CreateSystem = 59
        CreateProjectManagement = 60
        CreatePrelim = 61
        CreateFolder = 62
        CreateSpecification = 63
        CreateProduct = 64
    End Enum

    Friend Enum GuidanceError
        NoError = 0
        RegistryKeyMissing = 1
        RegistryKeyBlank = 2
        GuidanceFileDoesNotExist = 3
    End Enum

    ''' <summary>
    ''' The numbers are what LoadOptionsFromReg reads from the Options\Format registry value, so a
    ''' stored 3 selects UpperCase.
    ''' </summary>
    Public Enum enOptionAnnotationFormat
        NotSet = 0
        AsSourceDocument = 1
        CamelCase = 2
        UpperCase = 3
        LowerCase = 4
    End Enum

    ''' <summary>
    ''' These values are passed as the uCommand argument of HTMLHelp.
    ''' </summary>
    Public Enum HTMLHelpCommand
        HH_DISPLAY_TOPIC = &H0
        HH_DISPLAY_TOC = &H1
        HH_DISPLAY_INDEX = &H2
        HH_DISPLAY_SEARCH = &H3
        HH_HELP_CONTEXT = &HF
        HH_CLOSE_ALL = &H12
    End Enum

    Declare Function LoadLibrary Lib "kernel32.dll" Alias "LoadLibrary" (ByVal lpFileName As String) As IntPtr
    Declare Function FreeLibrary Lib "kernel32.dll" Alias "FreeLibrary" (ByVal hModule As IntPtr) As Boolean

#End Region

#Region "Windows API"

    Public Declare Auto Function HTMLHelp Lib "hhctrl.ocx" Alias "HtmlHelp" (ByVal hWndCaller As IntPtr, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer

#End Region

#Region "Global Constants"

    Public g_strQUAVOVEXPlusURL As String = "http://services.welronor.com/nbsproductdata"
    Public g_bAlwaysOnTop As Boolean = My.Settings.boolAlwaysOnTop

    Public g_strCaption As String = "Annotator"
    Public g_bDisableAnnotationButton As Boolean = False

    Friend CONST_HTML_STARTDIV As String = "<div style=""font-size: 9pt; font-family: verdana; color: #666666"">"
    Friend CONST_HTML_CUSTOMERCENTREDETAILS As String = "Please contact the QUAVOVEX Customer Centre on 0800 000 0000."
    Friend CONST_HTML_ENDDIV As String = "</div>"

#End Region

#Region "Registry"

    ''' <summary>
    ''' Prefix for every per-user settings path built by CreateNewKey, SetKeyValue and GetKeyValue;
    ''' it already ends with a backslash.
    ''' </summary>
    Friend ReadOnly Property Registry_Root() As String
        Get
            Registry_Root = CONST_REG_ROOT
        End Get
    End Property

#End Region

#Region "Get Specifier Type Code"

    ''' <summary>
    ''' return enum for document type
    ''' </summary>
    Friend Function GetDocType(ByVal strFileName As String) As FileTypes

        Dim fi As FileInfo
        Dim strExt As String

        Try

            ' FileInfo throws for an empty, null or malformed path, and the Catch turns that into
            ' Unknown instead of an error.
            fi = New FileInfo(strFileName)

            ' Lower-casing makes the match case-insensitive, so "Job.LSTDPRLM" gives ".lstdprlm"
            ' and therefore Specifier. A name with no extension gives "" and falls to Unknown.
            strExt = fi.Extension.ToLower()

            Select Case strExt
                Case EXT_SPEC, EXT_ES_OS_SPEC, EXT_ES_SPEC, _
                      EXT_L_OS_SPEC, EXT_L_SPEC, EXT_OS_SPEC, _
                      EXT_PRLM, EXT_OS_PRLM, EXT_ES_PRLM, EXT_ES_OS_PRLM, _
                      EXT_L_PRLM, EXT_L_OS_PRLM

                    GetDocType = FileTypes.Specifier

                Case EXT_SCHED_SDL, EXT_SCHED_PLM
                    GetDocType = FileTypes.Scheduler

                Case EXT_COST_TRACKING_SDLX
                    GetDocType = FileTypes.CostTracking

                Case EXT_QUAVOVEX_CREATE_SPEX
                    GetDocType = FileTypes.QUAVOVEXCreate

                Case Else
                    GetDocType = FileTypes.Unknown

            End Select

        Catch ex As Exception

            GetDocType = FileTypes.Unknown

        End Try

    End Function

    ''' <summary>
    ''' Splits the Specifier extensions into product families, pairing each spec extension with its
    ''' prlm counterpart and grouping standard and non-standard forms together. Schedule extensions,
    ''' unknown extensions and paths that FileInfo rejects give NotSpecFile.
    ''' LaunchSpecificationAtClause uses the result to choose the install registry key.
    ''' </summary>
    Friend Function GetSpecType(ByVal strFileName As String) As SpecFileTypes

        Dim fi As FileInfo
        Dim strExt As String

        Try

            fi = New FileInfo(strFileName)

            strExt = fi.Extension.ToLower()

            Select Case strExt
                Case EXT_SPEC, EXT_OS_SPEC, EXT_PRLM, EXT_OS_PRLM
                    GetSpecType = SpecFileTypes.Building

                Case EXT_ES_OS_SPEC, EXT_ES_SPEC, EXT_ES_PRLM, EXT_ES_OS_PRLM
                    GetSpecType = SpecFileTypes.ES

                Case EXT_L_OS_SPEC, EXT_L_SPEC, EXT_L_PRLM, EXT_L_OS_PRLM
                    GetSpecType = SpecFileTypes.Landscape

                Case Else
                    GetSpecType = SpecFileTypes.NotSpecFile

            End Select

        Catch ex As Exception

            GetSpecType = SpecFileTypes.NotSpecFile

        End Try

    End Function

    ''' <summary>
    ''' Only .sdl and .plm are recognised, compared after lower-casing, so ".SDL" also gives
    ''' Scheduler; anything else, including an invalid path, gives NotSchedFile.
    ''' </summary>
    Friend Function GetSchedType(ByVal strFileName As String) As SchedFileTypes

        Dim fi As FileInfo
        Dim strExt As String

        Try

            fi = New FileInfo(strFileName)

            strExt = fi.Extension.ToLower()

            If strExt = EXT_SCHED_SDL Then
                GetSchedType = SchedFileTypes.Scheduler
            ElseIf strExt = EXT_SCHED_PLM Then
                GetSchedType = SchedFileTypes.Preliminaries
            Else
                GetSchedType = SchedFileTypes.NotSchedFile
            End If

        Catch ex As Exception

            GetSchedType = SchedFileTypes.NotSchedFile

        End Try

    End Function

#End Region

#Region "Process Commandline arguments"

    ''' <summary>
    ''' Returns True only when a process was started; paths that show a message box or exit early
    ''' end with the default False. Only the Specifier branch and the last branch with a version
    ''' check pass the group, section and clause keys. The Scheduler branch and the viewer fallback
    ''' pass the file name alone.
    ''' </summary>
    Public Function LaunchSpecificationAtClause(ByVal fileName As String, Optional ByVal groupKey As String = "", Optional ByVal sectionKey As String = "", Optional ByVal clauseKey As String = "") As Boolean

        Dim appToUse As String = ""
        Dim fileType As FileTypes = GetDocType(fileName)

        Select Case fileType
            Case FileTypes.Specifier

                Dim regPath As String = ""

                'In order to locate the correct specifier version we need to find out if this is a Building/ES/Landscape document
                'And then locate the appropriate registry entry
                Select Case GetSpecType(fileName)
                    Case SpecFileTypes.Building
                        regPath = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Install"
                    Case SpecFileTypes.ES
                        regPath = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Install"
                    Case SpecFileTypes.Landscape
                        regPath = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Install"
                    Case Else
                        FallbackToViewer(fileName)
                End Select

                'Next get the install location of the specifier
                Dim regName As String = "InstallLocation"
                ' InstallLocation is used directly as the executable path, unlike the Scheduler
                ' branch, which appends an executable name. A missing key or value leaves appToUse
                ' empty or Nothing, and File.Exists then reports False.
                Dim specRegKey As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(regPath, False)
                If Not specRegKey Is Nothing Then
                    appToUse = specRegKey.GetValue(regName)
                    specRegKey.Close()
                End If

                'Does Specifier exist?
                If Not File.Exists(appToUse) Then
                    'If Specifier install not located so try Viewer Path
                    appToUse = ReturnViewerPath()
                    ' ReturnViewerPath yields "" on any failure, so this same check also covers a
                    ' missing viewer install key.
                    If Not File.Exists(appToUse) Then
                        MessageBox.Show("No suitable application was found to view the document in")
                        Exit Function
                    End If
                End If

                'If we get here then Specifier or the Viewer exists on the system, so use it
                Dim proc As New Process
                proc.StartInfo.FileName = appToUse

                ' Spaces in the path become "||" so the command line splits on spaces into switch,
                ' path, group, section and clause. Example: "C:\My Docs\a.spec" with keys G1, S2,
                ' C3 gives \an C:\My||Docs\a.spec G1 S2 C3, the switch quoted so that Mono's shell-like
                ' split keeps its backslash. Empty keys leave trailing spaces.
                Dim strArgs As String = """\an"" " & fileName.Replace(" ", "||")
                strArgs = strArgs & " " & groupKey
                strArgs = strArgs & " " & sectionKey
                strArgs = strArgs & " " & clauseKey

                proc.StartInfo.Arguments = strArgs
                proc.StartInfo.UseShellExecute = True
                proc.StartInfo.CreateNoWindow = False
                proc.Start()
                Return True

            Case FileTypes.Scheduler

                ' Here InstallPath names a folder, so the executable name is appended. The file
                ' name goes as the sole argument, unquoted, and the clause keys are not passed.
                Dim schedInstall As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\QUAVABEX Ltd.\QUAVOVEXScheduler\Installation", False)
                If Not schedInstall Is Nothing Then
                    appToUse = schedInstall.GetValue("InstallPath")
                    schedInstall.Close()
                    appToUse = My.Computer.FileSystem.CombinePath(appToUse, "Scheduler.exe")
                    If File.Exists(appToUse) Then
                        Dim proc As New Process
                        With proc
                            .StartInfo.FileName = appToUse
                            .StartInfo.Arguments = fileName
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = False
                            .Start()
                        End With
                        Return True
                    End If
                End If
                'If gets here then Scheduler install not located
                Return FallbackToViewer(fileName)

            Case FileTypes.QUAVOVEXCreate

                ' This branch reads its install key from a different vendor path than the others,
                ' and when the application is missing it only shows a message, without trying the
                ' viewer.
                Dim createInstall As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\QUAVOVEX\QUAVOVEX Create", False)
                If Not createInstall Is Nothing Then
                    appToUse = createInstall.GetValue("InstallLocation")
                    createInstall.Close()
                    If File.Exists(appToUse) Then

                        Dim myProcess As New Process()
                        myProcess.StartInfo.FileName = appToUse

                        Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(appToUse)
                        Dim productVersion As String = versionInfo.ProductVersion
                        Dim strArgs As String

                        'Releases up to 1.0.24 just accept a path on the command line whereas later releases require /oa switch
                        'and the annotation codes need to be encoded in a single string with '_' as the delimiter
                        Dim objVersion As Version = Nothing
                        If Not Version.TryParse(productVersion, objVersion) OrElse objVersion <= New Version(1, 0, 24, 0) Then
                            strArgs = fileName
                        Else
                            strArgs = "/oa " & """" & fileName & """"
                            strArgs = strArgs & " """ & groupKey & "_" & sectionKey & "_" & clauseKey & """"
                        End If

                        myProcess.StartInfo.Arguments = strArgs

                        myProcess.StartInfo.UseShellExecute = True
                        myProcess.StartInfo.CreateNoWindow = False
                        myProcess.Start()
                        Return True
                    End If
                End If
                'If gets here then QUAVOVEX Create install not located
                MessageBox.Show("No suitable application was found to view the document in")

            Case Else
                Return FallbackToViewer(fileName)

        End Select

    End Function

    ''' <summary>
    ''' Opens the document in the viewer with the same \an switch and space-to-|| encoding as the
    ''' Specifier branch, but with a leading space and no group, section or clause keys. Returns
    ''' True after starting the process and the default False when the viewer is missing.
    ''' </summary>
    Private Function FallbackToViewer(ByVal strViewerArgs As String) As Boolean
        Dim appToUse As String = ReturnViewerPath()
        If Not File.Exists(appToUse) Then
            MessageBox.Show("No suitable application was found to view the document in")
        Else
            Dim proc As New Process
            With proc
                .StartInfo.FileName = appToUse
                .StartInfo.Arguments = " ""\an"" " & strViewerArgs.Replace(" ", "||")
                .StartInfo.UseShellExecute = True
                .StartInfo.CreateNoWindow = False
                .Start()
            End With
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds the viewer path from the tools install folder plus a fixed executable name. A missing
    ''' key gives "", and so does any exception raised while reading or combining the value. Callers
    ''' test the result with File.Exists.
    ''' </summary>
    Private Function ReturnViewerPath() As String
        Try
            Dim appToUse As String = ""
            Dim viewerInstall As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Tools")
            If Not viewerInstall Is Nothing Then
                appToUse = My.Computer.FileSystem.CombinePath(viewerInstall.GetValue("InstallLocation"), "PrisaNex.exe")
                viewerInstall.Close()
            End If
            Return appToUse

        Catch ex As Exception
            Return ""
        End Try
    End Function

#End Region

#Region "Validate "

    ''' <summary>
    ''' Returns "" when the file at strXMLTemp, a path or URI rather than XML text, loads, has a
    ''' root xmlns equal to the schema's target namespace, and validates against XSDContent.
    ''' Otherwise it returns a message, and the checks stop at the first failure in that order.
    ''' </summary>
    Public Function ValidateXML(ByVal strXMLTemp As String, ByVal XSDContent As String) As String

        Const CONST_XMLNAMESPACE As String = "xmlns"

        Dim reader As XmlReader = Nothing
        Dim schemaReader As XmlReader = Nothing

        Try

            Dim doc As New XmlDocument()
            ' With no resolver, loading the document does not fetch external DTDs or entities it
            ' references.
            doc.XmlResolver = Nothing

            'Load the XML document in a XMLDocument object
            Try
                ' Any load failure, including a missing file, is reported as not well formed, so
                ' the handlers below only see errors raised after this point.
                doc.Load(strXMLTemp)
            Catch theExceotion As Exception
                ValidateXML = "XML was not well formed"
                Exit Function
            End Try

            'Get the Schema
            Dim XSDContentAsBytes As Byte()
            ' ASCII encoding turns every non-ASCII character in the schema text into '?', so the
            ' schema is read as written only when it is plain ASCII.
            XSDContentAsBytes = System.Text.Encoding.ASCII.GetBytes(XSDContent)
            Dim myMemoryStream As System.IO.MemoryStream = New System.IO.MemoryStream(XSDContentAsBytes)
            schemaReader = XmlReader.Create(myMemoryStream)
            ' With no validation event handler, a schema error throws XmlSchemaException, which is
            ' caught below with its line and position.
            Dim XSDSchema As XmlSchema = XmlSchema.Read(schemaReader, Nothing)

            'Check for Namespace using xml object
            Dim xmlNamespace As String = ""

            ' The root element's xmlns attribute is read, past any XML declaration or comment
            ' before it. A root with no xmlns attribute gives "".
            If (Not doc.DocumentElement Is Nothing) Then
                If (Not doc.DocumentElement.Attributes Is Nothing) Then
                    xmlNamespace = doc.DocumentElement.GetAttribute(CONST_XMLNAMESPACE)
                End If
            End If

            ' VB string equality treats Nothing as "", so a schema with no targetNamespace matches
            ' a root without xmlns. A targetNamespace of "urn:x" passes only for a root carrying
            ' xmlns="urn:x".
            If Not XSDSchema.TargetNamespace = xmlNamespace Then
                ValidateXML = "Invalid namespace found"
                Exit Function
            End If

            'Set the validation settings.
            Dim settings As New XmlReaderSettings()

            ' Validation happens in the reader created below, which catches structural errors that
            ' the plain load above could not.
            settings.ValidationType = ValidationType.Schema
            settings.Schemas.Add(XSDSchema)
            settings.ValidationFlags = XmlSchemaValidationFlags.ProcessInlineSchema
            settings.ValidationFlags = XmlSchemaValidationFlags.ReportValidationWarnings
            settings.ValidationFlags = XmlSchemaValidationFlags.ProcessSchemaLocation

            'Create the XmlReader object.
            reader = XmlReader.Create(XmlReader.Create(strXMLTemp), settings)

            'Parse the file.
            While reader.Read()
            End While

            ' Reaching here means the reader got to the end with no exception. Because no
            ' ValidationEventHandler is attached, each validation error would instead have thrown
            ' an XmlSchemaValidationException, which the XmlSchemaException handler reports.
            ValidateXML = ""

        Catch XMLexp As XmlException

            Return "Error on line " & XMLexp.LineNumber & ", " & _
                    "Position " & XMLexp.LinePosition & ", " & XMLexp.Message

        Catch XMLSchemaexp As XmlSchemaException

            Return "Error on line " & XMLSchemaexp.LineNumber & ", " & _
                    "Position " & XMLSchemaexp.LinePosition & ", " & XMLSchemaexp.Message

        Catch ex As Exception

            ' Any other exception returns only its message, with no position.
            Return ex.Message.ToString()

        Finally

            ' Finally runs on every exit, including the early Exit Function returns, so whichever
            ' readers were created get closed.
            If (Not reader Is Nothing) Then
                reader.Close()
            End If

            If (Not schemaReader Is Nothing) Then
                schemaReader.Close()
            End If

        End Try

    End Function

#End Region

#Region "Format Display Strings"

    ''' <summary>
    ''' Applies the user's chosen casing to a tree label. With NotSet, AsSourceDocument or an
    ''' out-of-range value from the registry, the string comes back as given, because no other case
    ''' matches.
    ''' </summary>
    Public Function FormatDisplayString(ByVal strDisplayString As String) As String

        'Set the default function return
        FormatDisplayString = strDisplayString

        'We perform necessary conversions now to save time when loading tree
        Select Case g_enOptionAnnotationFormat
            Case enOptionAnnotationFormat.AsSourceDocument
                FormatDisplayString = strDisplayString
            Case enOptionAnnotationFormat.CamelCase
                FormatDisplayString = CamelCase(strDisplayString)
            Case enOptionAnnotationFormat.LowerCase
                FormatDisplayString = strDisplayString.ToLower
            Case enOptionAnnotationFormat.NotSet
                FormatDisplayString = strDisplayString
            Case enOptionAnnotationFormat.UpperCase
                FormatDisplayString = strDisplayString.ToUpper
        End Select

    End Function

    ''' <summary>
    ''' Walks the string from its last character to its first and replaces every character outside
    ''' the allowed set with a space; tabs are kept. The set holds letters, digits and the listed
    ''' symbols, matched case-insensitively. Proper case is then applied, so "EXTERNAL WALLS."
    ''' becomes "EXTERNAL WALLS " and then "External Walls ".
    ''' </summary>
    Private Function CamelCase(ByVal vIn As String) As String
        Dim strOriginal As String = vIn
        Dim i As Long

        Try
            For i = Len(vIn) To 1 Step -1

                If Mid$(vIn, i, 1) <> vbTab Then
                    If (InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789/\!£$%^&*()_+-=|?><'@~#{[}]", Mid$(vIn, i, 1), CompareMethod.Text) = 0) Then
                        ' vIn is a ByVal copy, so the caller's string is untouched and strOriginal
                        ' still holds the original.
                        Mid(vIn, i, 1) = " "
                    End If
                End If

            Next

            CamelCase = Replace(StrConv(vIn, vbProperCase), "", "")
        Catch
            ' Any error in the conversion returns the input unaltered, not a partial result.
            Return strOriginal
        End Try

    End Function

#End Region

#Region "Options"

    ''' <summary>
    ''' Must run before FormatDisplayString is relied on. A missing Format value comes back as
    ''' Nothing, which CInt turns into 0 (NotSet), and a non-numeric value throws and selects
    ''' AsSourceDocument. A number outside the enum, such as 9, is stored as it is and changes no
    ''' string.
    ''' </summary>
    Public Sub LoadOptionsFromReg()
        'If the key positively exists we get an annotation format


        Try
            g_enOptionAnnotationFormat = CInt(GetKeyValue("Options", "Format", False))
        Catch ex As Exception
            g_enOptionAnnotationFormat = enOptionAnnotationFormat.AsSourceDocument
        End Try


    End Sub

#End Region

#Region "Registry"


    ''' <summary>
    ''' Creates the named subkey below Registry_Root in HKEY_CURRENT_USER, or opens it if it already
    ''' exists, then closes both handles at once; nothing is written into it.
    ''' </summary>
    Public Sub CreateNewKey(ByVal sNewKeyName As String)
        Dim myUserKey As RegistryKey

        myUserKey = My.Computer.Registry.CurrentUser

        myUserKey.CreateSubKey(Registry_Root & "\" & sNewKeyName).Close()

        myUserKey.Close()

    End Sub

    ''' <summary>
    ''' Writes only string (REG_SZ) and DWORD (REG_DWORD) values, and any other lValueType is
    ''' ignored without error. Registry.SetValue creates the key path if needed, so
    ''' SetKeyValue("MRU", "1", "C:\a.spec", REG_SZ) writes value "1" under the MRU subkey.
    ''' </summary>
    Public Sub SetKeyValue(ByVal sKeyName As String, _
                            ByVal sValueName As String, _
                            ByVal vValueSetting As Object, ByVal lValueType As Long)

        Dim sCompositeKeyName As String

        sCompositeKeyName = "HKEY_CURRENT_USER\" & Registry_Root & "\"

        sCompositeKeyName = sCompositeKeyName & sKeyName

        If lValueType = REG_SZ Or lValueType = REG_DWORD Then

            ' A number stored as REG_SZ is written as its text, as the Windows registry does.
            If lValueType = REG_SZ Then vValueSetting = CStr(vValueSetting)
            My.Computer.Registry.SetValue(sCompositeKeyName, sValueName, vValueSetting, CType(lValueType, RegistryValueKind))

        End If

    End Sub

    ''' <summary>
    ''' Reads one value from the per-user path, or from the identical path under HKEY_LOCAL_MACHINE
    ''' when bLocalMachine is True. Registry.GetValue returns Nothing both when the key is absent
    ''' and, given the Nothing default, when the value is absent, so callers must handle Nothing.
    ''' </summary>
    Public Function GetKeyValue(ByVal sKeyName As String, _
                                ByVal sValueName As String, Optional ByVal bLocalMachine As Boolean = False) As Object

        Dim sCompositeKeyName As String
        Dim vReturnValue As Object

        If bLocalMachine = False Then
            sCompositeKeyName = "HKEY_CURRENT_USER\" & Registry_Root & "\"
        Else
            sCompositeKeyName = "HKEY_LOCAL_MACHINE\" & Registry_Root & "\"
        End If

        sCompositeKeyName = sCompositeKeyName & sKeyName

        vReturnValue = My.Computer.Registry.GetValue(sCompositeKeyName, sValueName, Nothing)

        GetKeyValue = vReturnValue

    End Function

    ''' <summary>
    ''' Reads the values named "1" up to intMaxNo under strKeyName and returns, in that order, only
    ''' those naming files that still exist. The list can therefore be shorter than intMaxNo, with
    ''' any gaps closed up.
    ''' </summary>
    Public Function ReturnMRUCollection(ByVal intMaxNo As Integer, ByVal strKeyName As String) As ArrayList

        Dim i As Integer
        Dim alMRU As New ArrayList
        Dim strFile As String

        'We limit max no to 5 anyway, but lets be tidy, and give them a sensible no if they have given us a silly value
        If intMaxNo > 5 Then
            intMaxNo = 5
        ElseIf intMaxNo < 1 Then
            intMaxNo = 1
        End If

        For i = 1 To intMaxNo

            strFile = GetKeyValue(strKeyName, CStr(i))

            ' A missing value arrives as Nothing, which VB string comparison treats as equal to
            ' "", so it is skipped here as well.
            If Not strFile = "" Then
                'check that file exists before adding it to array
                If My.Computer.FileSystem.FileExists(strFile) Then alMRU.Add(strFile)
            End If

        Next

        ReturnMRUCollection = alMRU

    End Function

    ''' <summary>
    ''' Rebuilds the list with strFilePath first, followed by the still-existing earlier entries in
    ''' their old order minus any with the same full path. The new list is then written back from
    ''' value 1 onward.
    ''' </summary>
    Public Sub AddItemToMRU(ByVal strFilePath As String, _
                            ByVal intMaxNo As Integer, _
                            ByVal strKeyName As String)

        Dim alMRU, alNewMRU As ArrayList

        alNewMRU = New ArrayList

        alMRU = ReturnMRUCollection(intMaxNo, strKeyName)

        'put the latest file at the top of the list
        alNewMRU.Add(strFilePath)

        'now look for that file in the MRU collection, if found, do not add it again
        Dim fileToAdd As FileInfo
        Dim filePath As String
        ' count already includes the new file, so with intMaxNo 5 and five stored files the list
        ' keeps the new file plus up to four others.
        Dim count As Integer = 1

        fileToAdd = New FileInfo(strFilePath)

        For Each filePath In alMRU

            Dim compFile As New FileInfo(filePath)

            ' FullName turns a relative path into an absolute one before the comparison, so the
            ' same file reached through a different relative path is still dropped.
            If compFile.Exists AndAlso Not fileToAdd.FullName.Equals(compFile.FullName) Then
                alNewMRU.Add(filePath)
                count = count + 1
                If count >= intMaxNo Then Exit For
            End If

            compFile = Nothing

        Next

        SaveMRUToRegistry(alNewMRU, intMaxNo, strKeyName)

    End Sub

    ''' <summary>
    ''' Writes entries as REG_SZ values named "1", "2" and so on, in list order. Values numbered
    ''' above the list's count are left as they were.
    ''' </summary>
    Public Sub SaveMRUToRegistry(ByVal alMRU As ArrayList, _
                                 ByVal intMaxNo As Integer, _
                                 ByVal strKeyName As String)

        Dim i As Integer

        For i = 1 To alMRU.Count
            SetKeyValue(strKeyName, i.ToString, alMRU.Item(i - 1), REG_SZ)
        Next

    End Sub

#End Region

End Module
