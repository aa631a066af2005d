' Holds the application's process-wide settings and lookup tables in one module: the current
' product type and service level, user permission and dialog-suppression flags, help and library
' locations, and the lists of user IDs marked as new or as new admins. Most members are shared
' state behind plain properties. The rest are mapping functions that turn the current ProductType
' and ProductServiceLevel into file extensions, library and search file names, help pages,
' registry keys and folder paths, so ApplicationType and SetServiceLevel must be set before those
' lookups give product-specific answers, and g_bIsStructural overrides several of them. Other
' helpers read and write the registry, check text and file names with regular expressions, rewrite
' guidance clause identifiers into help paths, launch external programs and show the product's own
' message box. Option Compare Text makes the = and <> operators and Select Case on strings ignore
' case throughout the module.
Option Compare Text

Imports Microsoft.Win32
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Net

Public Module modPublicValues

    ''' <summary>
    ''' IsRelease returns this constant, so the value is fixed at build time and no setter can
    ''' change it.
    ''' </summary>
    Private Const m_boolIsRelease As Boolean = True

    ''' <summary>
    ''' Nothing until SetNewUserAdmin first adds an ID; each add grows the array by one element with
    ''' ReDim Preserve, and UnsetNewUserAdmin shrinks it by one. Duplicate IDs are not prevented.
    ''' </summary>
    Private m_NewAdminUsers() As String 'can be used to grant current users admin status...
    ''' <summary>
    ''' Managed the same way as m_NewAdminUsers, through AddNewUser and RemoveNewUser; RemoveNewUser
    ''' also clears the matching entry from the admin list.
    ''' </summary>
    Private m_NewUsers() As String 'can be used to make current users new (ie. read-only...
    Private m_strHelpFileLocation As String
    Private m_strHelpFileName As String
    ''' <summary>
    ''' When True, GetProductionGuidancePath looks up a guidance folder in the registry; when False
    ''' that function returns an empty string.
    ''' </summary>
    Private m_boolIsProduction As Boolean 'Added to stop stealing...
    Private m_bIsQUAVOVEXSpecXFile As Boolean
    ''' <summary>
    ''' Read by ReturnLibraryServiceLevelLetter, which takes the last character of this name,
    ''' without its extension, as the library letter when IsQuavovexSpecXFile is set.
    ''' </summary>
    Private m_strSpecXFileName As String
    Private m_strSpecXPropValsFileName As String
    Private m_boolAreGCWLibrariesAllowed As Boolean

    ''' <summary>
    ''' Zero-initialised, so UserPermission reads as Manager, the enum's zero value, until it is
    ''' set.
    ''' </summary>
    Private m_userPermission As modPublicValues.UserPermissions
    Private m_bIsDocumentRestricted As Boolean
    Private m_bIndicateValidateInColour As Boolean
    Private m_bAllowValidateNotification As Boolean

    Public Const POPUP_PROPERTY_MANUFACTURER As String = "0002"
    Public Const POPUP_PROPERTY_NBSPLUS As String = "0003"

#Region " Subs and Functions "
    Private m_strLibraryLocation As String
    ''' <summary>
    ''' Zero-initialised, so ReportType reads as ContractAdministrator until it is set.
    ''' </summary>
    Private m_reportType As ReportTypes


#End Region

#Region "Structures & Enumerations"
    ''' <summary>
    ''' Base of the Win32 list-view message numbers; the three messages below are offsets from it as
    ''' in the Windows headers, and all of them are sent by SetLVSubImages.
    ''' </summary>
    Private Const LVM_FIRST As Short = &H1000
    Private Const LVM_GETEXTENDEDLISTVIEWSTYLE As Integer = (LVM_FIRST + 55)
    Private Const LVM_SETEXTENDEDLISTVIEWSTYLE As Integer = (LVM_FIRST + 54)
    ''' <summary>
    ''' Extended list-view style bit that lets subitems show images; SetLVSubImages ORs it into, or
    ''' masks it out of, the control's current extended style.
    ''' </summary>
    Private Const LVS_EX_SUBITEMIMAGES As Short = &H2
    ''' <summary>
    ''' Mask bit telling LVM_SETITEM that only the iImage member of the LVITEM is to be applied.
    ''' </summary>
    Private Const LVIF_IMAGE As Short = &H2
    Private Const LVM_SETITEM As Integer = (LVM_FIRST + 6)

    ' HWND, UINT, WPARAM, LPARAM 
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
                (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' Managed copy of the native list-view item record, written into unmanaged memory by
    ''' SetLVSubImages. VB structures lay out sequentially by default, so the fields must keep this
    ''' order and these types for the native side to read them at the right offsets.
    ''' </summary>
    Private Structure LVITEM
        Dim mask As Integer
        Dim iItem As Integer
        Dim iSubItem As Integer
        Dim state As Integer
        Dim stateMask As Integer
        ''' <summary>
        ''' Left Nothing by SetLVSubImages, so it is marshalled as a null string pointer; with only
        ''' LVIF_IMAGE in mask the control does not read it.
        ''' </summary>
        Dim Text As String
        Dim cchTextMax As Integer
        Dim iImage As Integer
        Dim lParam As Integer
        Dim iIndent As Integer
    End Structure

    ''' <summary>
    ''' Tells users of sttLinkInfo what kind of target LinkURL holds; HelpLink is the default chosen
    ''' by the sttLinkInfo constructor.
    ''' </summary>
    Public Enum LinkTypes
        HelpLink = 0
        Url = 1
        WindowsInformationMessageBox = 2
    End Enum

    Public Enum QUAVOVEXDialogResult
        Yes = 0
        OK = 1
        No = 2
        Cancel = 3
        None = 4
    End Enum

    Public Enum QUAVOVEXMsgBoxStyle
        Exclamation = 0
        Information = 1
        OKCancel = 2
        OKOnly = 64
        Question = 65
        YesNo = 66
        YesNoCancel = 67
    End Enum

    ''' <summary>
    ''' PrintAll is an alias of All, so both names have the value 5 and compare equal; the members
    ''' after it continue from 6.
    ''' </summary>
    Public Enum ReportTypes
        ContractAdministrator = 0
        MainContractorsActions = 1
        MaintenanceLog = 2
        ManufacturersProducts = 3
        PreTenderHealthAndSafety = 4
        All = 5
        ' Names the print options of other parts use.
        PrintAll = All
        Specification = 6
        FixedPrint = 7
        FixedPrintPDF = 8
        EditablePrint = 9
        CombinedPrint = 10
        RevisionReport = 11
        ComparisionReport = 12
        PipeGradientReport = 13
        TankDimensionsReport = 14
        CableDuctSizeReport = 15
        BillOfQuantitiesReport = 16
    End Enum

    ''' <summary>
    ''' The aliases share values with the first six members, so, for example, perEditor,
    ''' CommonEditor and Editor are all 1 and a Select Case branch for one also catches the others;
    ''' which name Enum.ToString gives for a shared value is not defined.
    ''' </summary>
    Public Enum UserPermissions
        Manager = 0
        Editor = 1
        User = 2
        Reader = 3
        NoAccess = 4
        Undefined = 5
        ' Names other parts use for the same permissions, then the permissions only they know.
        perManager = Manager
        CommonManager = Manager
        perEditor = Editor
        CommonEditor = Editor
        [ReadOnly] = Reader
        NoPermission = NoAccess
        Unknown = Undefined
        ''' <summary>
        ''' Permissions known only to other parts start at 6, so they never collide with the shared
        ''' values 0 to 5.
        ''' </summary>
        Standard = 6
        Advanced = 7
        Expert = 8
        Supervisor = 9
        Purchaser = 10
        DocumentPublisher = 11
        upSpecifier = 12
    End Enum
#End Region

#Region " Public Functions that determine the current product - exist at Admin, Men and Spec level "

    ''' <summary>
    ''' Zero-initialised, so the product reads as NotDefined until ApplicationType is set; the
    ''' extension and name lookups below then return empty strings or their Building defaults.
    ''' </summary>
    Private m_enProductType As ProductType
    ''' <summary>
    ''' Changed only by SetServiceLevel, which translates integer codes; zero-initialised to
    ''' QUAVOVEXUnspecified.
    ''' </summary>
    Private m_enServiceLevel As ProductServiceLevel
    ''' <summary>
    ''' Written by the ApplicationType setter and the ServiceLevelName getter, and used to build the
    ''' My Documents folders and the production guidance registry key; stays Nothing until one of
    ''' the four mapped products is chosen.
    ''' </summary>
    Private m_strProductRegistryName As String

    Private m_bDisableRemoveEditingRestrictions As Boolean
    Private m_bIsWindows98 As Boolean
    Private m_bShowSectionalPrintOptions As Boolean
    Private m_strDefaultSpecLocation As String
    Private m_strOfficePrintSettingsFile As String

    Private m_bCreateLastKnownGoodBackup As Boolean
    Private m_bStructuralActivated As Boolean
    Private m_bIs2007GuidanceFormat As Boolean
    Private m_bIsTechnicalAuthor As Boolean

    Public m_bNetworkError As Boolean = False

    ''' <summary>
    ''' The aliases share the values of QUAVOVEXBuilding, QUAVOVEXLandscape, QUAVOVEXEngServices and
    ''' QUAVOVEXPerspective, so every lookup in this module treats them exactly like those members;
    ''' products known only to other parts start at 8.
    ''' </summary>
    Public Enum ProductType
        NotDefined = 0
        QUAVOVEXSpecman = 1
        QUAVOVEXSpecWriter = 2
        QUAVOVEXLandscape = 3
        QUAVOVEXEngServices = 4
        QUAVOVEXBuilding = 5
        QUAVOVEXPerspective = 6
        QUAVOVEXBuildingSouthAfrica = 7
        ' Names other parts use for the same products, then the products only they know.
        Building = QUAVOVEXBuilding
        enTypeBuilding = QUAVOVEXBuilding
        Landscape = QUAVOVEXLandscape
        enTypeLandscape = QUAVOVEXLandscape
        comServices = QUAVOVEXEngServices
        enTypeEngineeringServices = QUAVOVEXEngServices
        PrisaNex = QUAVOVEXPerspective
        ePro = QUAVOVEXPerspective
        PRODUCT_QUAVOVEX = QUAVOVEXPerspective
        Specification = 8
        SpecView = 9
        State = 10
        QUAVOVEXMasterSpec = 11
        DayToDay = 12
        DayToDayLite = 13
        DMSPerspectiveWeb = 14
        BrabeRel_BIM = 15
        DocumentPublisher = 16
        EstimateMaster_Edition = 17
        Express = 18
        ProductDPO = 19
        Publish2000 = 20
    End Enum

    ''' <summary>
    ''' The stored values differ from the integer codes SetServiceLevel accepts, e.g. code 1 stores
    ''' QUAVOVEXBuildingFull, whose value is 2; SetServiceLevel never produces QUAVOVEXSpecman.
    ''' </summary>
    Public Enum ProductServiceLevel
        QUAVOVEXUnspecified = 0
        QUAVOVEXSpecman = 1
        QUAVOVEXBuildingFull = 2
        QUAVOVEXBuildingAbridged = 3
        QUAVOVEXBuildingMinorWorks = 4
        QUAVOVEXLandscape = 5
        NBSESFull = 6
        NBSESAbridged = 7
        QUAVOVEXBuildingSA = 8
    End Enum

    ''' <summary>
    ''' Checked by GetProductLicFileName before m_bOriginallySpecWriter, so when both are set the
    ''' SpecMan licence name wins.
    ''' </summary>
    Private m_bOriginallySpecMan As Boolean = False


    ''' <summary>
    ''' Result type of ReturnLibraryServiceLevel; the member values do not match the integer codes
    ''' that function reads.
    ''' </summary>
    Public Enum LibraryServiceLevel
        Landscape = 0
        MinorWorks = 1
        Intermediate = 2
        Standard = 3
        EngineeringServicesDomestic = 4
        EngineeringServicesCore = 5
        EngineeringServicesSpecialist = 6
        User = 7
        NewUser = 8
    End Enum

    ''' <summary>
    ''' Translates a stored integer library code into LibraryServiceLevel; the codes do not follow
    ''' the enum's order, e.g. 7 gives EngineeringServicesCore (5) and 1 gives Standard (3).
    ''' </summary>
    Public Function ReturnLibraryServiceLevel(ByVal intLSL As Integer) As LibraryServiceLevel

        ' Bed of Structural
        If g_bIsStructural Then
           ' In structural mode intLSL is ignored and the result is always Standard.
           Return LibraryServiceLevel.Standard

        End If
        Select Case intLSL
            Case 7
                Return LibraryServiceLevel.EngineeringServicesCore
            Case 6
                Return LibraryServiceLevel.EngineeringServicesDomestic
            Case 5
                Return LibraryServiceLevel.EngineeringServicesSpecialist
            Case 4
                Return LibraryServiceLevel.Landscape
            Case 3
                Return LibraryServiceLevel.MinorWorks
            Case 2
                Return LibraryServiceLevel.Intermediate
            Case 1
                Return LibraryServiceLevel.Standard
            ' Short.MaxValue, 32767, marks a new-user library; every code not listed, including 0
            ' and negative codes, falls through to User.
            Case Short.MaxValue
                Return LibraryServiceLevel.NewUser
            Case Else
                Return LibraryServiceLevel.User
        End Select

    End Function

    ''' <summary>
    ''' Gives the one-letter library code for a library integer code. Codes 5 and 1 both give "S",
    ''' so the letter alone cannot tell them apart, and unlike ReturnLibraryServiceLevel this
    ''' function does not look at g_bIsStructural.
    ''' </summary>
    Public Function ReturnLibraryServiceLevelLetter(ByVal intLSL As Integer) As String

        Select Case intLSL
            Case 7
                Return "C"
            Case 6
                Return "D"
            Case 5
                'changed from Q to S on 7th Novemeber 2005
                Return "S"
            Case 4
                Return "L"
            Case 3
                Return "M"
            Case 2
                Return "I"
            Case 1
                'changed from Q to S on 7th Novemeber 2005
                Return "S"
            Case Else
                'get the user service level (Library) from the .spex filename - this is changing!!
                If IsQuavovexSpecXFile AndAlso SpecXFileName.Length > 0 Then
                    If ApplicationType <> ProductType.QUAVOVEXLandscape Then
                        Dim strTmp As String = IO.Path.GetFileNameWithoutExtension(SpecXFileName)
                        Dim intLength As Integer = strTmp.Length
                        ' Takes the last character of the name without its extension, e.g.
                        ' "C:\Libs\LibraryM.nbsspecx" gives "LibraryM" and so "M". A name that is
                        ' only an extension leaves an empty stem, and Substring(-1) then throws.
                        Dim strLib As String = strTmp.Substring(intLength - 1)
                        Return strLib.ToUpper
                    Else
                        ' Landscape SpecX libraries report "S" whatever their file name.
                        Return "S"
                    End If
                Else
                    Return ""
                End If
        End Select

    End Function

    ''' <summary>
    ''' Like ReturnLibraryServiceLevelLetter but gives lower-case codes of two or three letters, and
    ''' returns an empty string for any unlisted code with no fallback to the SpecX file name.
    ''' </summary>
    Public Function ReturnLibraryServiceLevelLetterForQUAVOVEXPlus(ByVal intLSL As Integer) As String

        'if we are in SA, return SA as the service level directly as SA library names don't follow standard naming convention...
        If ApplicationType = ProductType.QUAVOVEXBuildingSouthAfrica Then
            ' South Africa returns before intLSL is examined, so in that product every code gives
            ' "sa".
            Return "sa"
        End If

        Select Case intLSL
            Case 7
                Return "esc"
            Case 6
                Return "esd"
            Case 5
                Return "ess"
            Case 4
                Return "lv"
            Case 3
                Return "mv"
            Case 2
                Return "iv"
            Case 1
                Return "sv"
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Joins the nbso resource prefix, filePath, the resource library name with its Images query
    ''' and imgName with nothing in between, so filePath must already end with a path separator and
    ''' imgName must not start with one.
    ''' </summary>
    Public Function GetNBSOProtImgPath(ByVal filePath As String, ByVal imgName As String) As String
        Return "nbso://res/" & filePath & "QUAVOVEXSpecUIResources.lib?p=Images//" & imgName
    End Function


    Public Function ReturnNonBracketedTitle(ByVal originalTitle As String) As String

        ' Titles under five characters are returned unchanged, which also keeps the
        ' three-character Substring on the next line in range.
        If originalTitle.Length < 5 Then Return originalTitle
        If originalTitle.Substring(0, 3) <> "quavovex" Then Return originalTitle
        Dim intPos As Integer = originalTitle.IndexOf("(")
        If intPos > 0 Then
            Return originalTitle.Substring(0, intPos - 1)
        Else
            Return originalTitle
        End If
    End Function

    Private m_strLoggedOnUserID As String = ""
    Private m_strLoggedOnUserPassword As String = String.Empty
    ''' <summary>
    ''' Text shown inside GuidanceOnlineUpdateStatusHTML until the setter replaces it.
    ''' </summary>
    Private m_strGuidanceOnlineUpdateStatusHTML As String = "Checking for updates..."
    Private m_strLicenceCode As String = ""
    ''' <summary>
    ''' Both flags drive the one-time Excel probe in IsExcelInstalled: m_boolCheckForExcelInstall
    ''' records that the probe has run and m_boolIsExcelInstalled holds its answer.
    ''' </summary>
    Private m_boolCheckForExcelInstall As Boolean = False
    Private m_boolIsExcelInstalled As Boolean = False

    ''' <summary>
    ''' The getter wraps the stored text in a horizontal rule and a div while the setter stores the
    ''' value raw, so reading back after a set gives the markup plus the value, not the value
    ''' itself. The value goes in without encoding, so it may carry HTML.
    ''' </summary>
    Public Property GuidanceOnlineUpdateStatusHTML() As String
        Get
            Dim strText As String = "<hr class=""libLinksTop"" style=""margin-bottom: 4px;""/>" & vbNewLine
            strText &= "<div style=""margin-bottom: 6px;"">" & m_strGuidanceOnlineUpdateStatusHTML & "</div>"
            Return strText
        End Get
        Set(ByVal Value As String)
            m_strGuidanceOnlineUpdateStatusHTML = Value
        End Set
    End Property

    Public Property LicenceCode() As String
        Get
            Return m_strLicenceCode
        End Get
        Set(ByVal Value As String)
            m_strLicenceCode = Value
        End Set
    End Property

    Public Property UserPermission() As UserPermissions
        Get
            Return m_userPermission
        End Get
        Set(ByVal Value As UserPermissions)
            m_userPermission = Value
        End Set
    End Property

    Public Property IsDocumentRestricted() As Boolean
        Get
            Return m_bIsDocumentRestricted
        End Get
        Set(ByVal Value As Boolean)
            m_bIsDocumentRestricted = Value
        End Set
    End Property

    Public Property IndicateValidateInColour() As Boolean
        Get
            Return m_bIndicateValidateInColour
        End Get
        Set(ByVal Value As Boolean)
            m_bIndicateValidateInColour = Value
        End Set
    End Property

    Public Property AllowValidateNotification() As Boolean
        Get
            Return m_bAllowValidateNotification
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowValidateNotification = Value
        End Set
    End Property

    Public Property ReportType() As ReportTypes
        Get
            Return m_reportType
        End Get
        Set(ByVal Value As ReportTypes)
            m_reportType = Value
        End Set
    End Property

    ''' <summary>
    ''' Probes for Excel at most once per process: the first call runs TryIsExcelInstalled and
    ''' caches the answer, and later calls return the cache even if Excel has been installed or
    ''' removed since.
    ''' </summary>
    Public Function IsExcelInstalled() As Boolean
        If m_boolCheckForExcelInstall Then
            Return m_boolIsExcelInstalled
        Else
            'this is the first time this call has been made...
            'None of the errors are thrown so trap them here...
            Try
                ' The flag is set before the probe, so a probe that fails is never retried.
                m_boolCheckForExcelInstall = True
                m_boolIsExcelInstalled = TryIsExcelInstalled()
                Return m_boolIsExcelInstalled
            Catch ex As Exception
                'no errors should be thrown, but if they are, ensure False is always returned
                m_boolIsExcelInstalled = False
                m_boolCheckForExcelInstall = True
                Return False
            End Try

        End If
    End Function

    ''' <summary>
    ''' Starts Excel through COM automation, reads its version string and closes it again; True
    ''' means a major version of 8 or more, matching the Excel 97 requirement stated in
    ''' GetExcelErrorMessage.
    ''' </summary>
    Private Function TryIsExcelInstalled() As Boolean
        Try
            ' CreateObject throws when Excel's automation class is not registered; the Catch below
            ' turns that into False.
            Dim objApp As Object = CreateObject("Excel.Application")
            ' version and quit are resolved at run time because objApp is typed Object.
            Dim strApp As String = objApp.version
            objApp.quit()
            ' Dropping the reference and forcing a collection lets the runtime release the COM
            ' object, so the Excel process can exit.
            objApp = Nothing
            GC.Collect()
            Dim intDecimalPos As Integer = strApp.IndexOf(".")
            Dim intVersion As Integer
            If intDecimalPos = -1 Then Return False
            ' Keeps the first Length minus dot-position characters, e.g. "16.0" has its dot at 2
            ' and length 4, so the first 2 characters, "16", remain.
            strApp = strApp.Substring(0, strApp.Length - intDecimalPos)
            ' A non-numeric prefix leaves intVersion at 0, so the result is False.
            If IsNumeric(strApp) Then
                intVersion = CInt(strApp)
            End If
            If intVersion >= 8 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Setting it also sets ProductRegistryName for the four products that have their own folders;
    ''' any other product keeps whatever registry name was stored before.
    ''' </summary>
    Public Property ApplicationType() As ProductType
        Get
            Return m_enProductType
        End Get
        Set(ByVal vNewValue As ProductType)
            m_enProductType = vNewValue
            Select Case vNewValue
                Case ProductType.QUAVOVEXLandscape
                    m_strProductRegistryName = "QUAVOVEX Landscape"
                Case ProductType.QUAVOVEXEngServices
                    m_strProductRegistryName = "Engineering Services"
                Case ProductType.QUAVOVEXBuilding
                    m_strProductRegistryName = "QUAVOVEX Building"
                Case ProductType.QUAVOVEXBuildingSouthAfrica
                    m_strProductRegistryName = "QUAVOVEX Building SA"
            End Select
        End Set
    End Property

    Public Property OriginallySpecMan() As Boolean
        Get
            Return m_bOriginallySpecMan
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bOriginallySpecMan = vNewValue
        End Set
    End Property

    Private m_bOriginallySpecWriter As Boolean = False
    Public Property OriginallySpecWriter() As Boolean
        Get
            Return m_bOriginallySpecWriter
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bOriginallySpecWriter = vNewValue
        End Set
    End Property

    Public Property LoggedOnUserID() As String
        Get
            Return m_strLoggedOnUserID
        End Get
        Set(ByVal vNewValue As String)
            m_strLoggedOnUserID = vNewValue
        End Set
    End Property

    Public Property LoggedOnUserPassword() As String
        Get
            Return m_strLoggedOnUserPassword
        End Get
        Set(ByVal vNewValue As String)
            m_strLoggedOnUserPassword = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Reflects only the last SetServiceLevel call; there is no setter that takes the enum
    ''' directly.
    ''' </summary>
    Public ReadOnly Property ServiceLevel() As ProductServiceLevel
        Get
            Return m_enServiceLevel
        End Get
    End Property

    ''' <summary>
    ''' Returns the product registry name, recomputed from the current product, rather than a
    ''' service-level name; reading it also rewrites m_strProductRegistryName, and for unmapped
    ''' products it returns whatever was stored before.
    ''' </summary>
    Public ReadOnly Property ServiceLevelName() As String
        Get
            Select Case m_enProductType
                Case ProductType.QUAVOVEXLandscape
                    m_strProductRegistryName = "QUAVOVEX Landscape"
                Case ProductType.QUAVOVEXEngServices
                    m_strProductRegistryName = "Engineering Services"
                Case ProductType.QUAVOVEXBuilding
                    m_strProductRegistryName = "QUAVOVEX Building"
                Case ProductType.QUAVOVEXBuildingSouthAfrica
                    m_strProductRegistryName = "QUAVOVEX Building SA"
            End Select
            Return m_strProductRegistryName
        End Get
    End Property

    Public Enum SpecBuilderViewType
        Navigator
        Library
        OfficeStandard
        CurrentSources
        BrowseTo
    End Enum

    ''' <summary>
    ''' Maps a search target to the library file searched for it; the user-spec members have no case
    ''' and give an empty string.
    ''' </summary>
    Public ReadOnly Property SearchLibraryName( _
                            ByVal eSearchType As SearchLibraryFiles _
                            ) As String
        Get
            Select Case eSearchType
                Case SearchLibraryFiles.QUAVOVEXBuildingFull
                    Return "nbsjsws.nbsspec"
                Case SearchLibraryFiles.QUAVOVEXBuildingAbridged
                    Return "nbsjiws.nbsspec"
                Case SearchLibraryFiles.QUAVOVEXBuildingMinorWorks
                    Return "nbsjmws.nbsspec"
                Case SearchLibraryFiles.QUAVOVEXBuildingPreliminaries
                    ' Building preliminaries depend on the current service level; Unspecified,
                    ' Specman, South Africa and every non-Building level fall back to the minor
                    ' works file.
                    Select Case ServiceLevel
                        Case ProductServiceLevel.QUAVOVEXBuildingFull
                            Return "NBSPF.nbsprlm"
                        Case ProductServiceLevel.QUAVOVEXBuildingAbridged
                            Return "NBSPI.nbsprlm"
                        Case ProductServiceLevel.QUAVOVEXBuildingMinorWorks
                            Return "NBSPM.nbsprlm"
                        Case Else
                            Return "NBSPM.nbsprlm"
                    End Select

                Case SearchLibraryFiles.QUAVOVEXLandscape
                    Return "NBSLANWS.lnbsspec"
                Case SearchLibraryFiles.QUAVOVEXLandscapePreliminaries
                    Return "NBSLANPR.lnbsprlm"

                Case SearchLibraryFiles.QUAVOVEXEngineeringCore
                    Return "nbsescws.esnbsspec"
                Case SearchLibraryFiles.QUAVOVEXEngineeringDomestic
                    Return "nbsesdws.esnbsspec"
                Case SearchLibraryFiles.QUAVOVEXEngineeringSpecialist
                    Return "nbsessws.esnbsspec"
                Case SearchLibraryFiles.QUAVOVEXEngineeringPreliminaries
                    Return "NBSESP.esNBSprlm"

                ' South Africa searches the same library file as Building minor works.
                Case SearchLibraryFiles.QUAVOVEXBuildingSA
                    Return "nbsjmws.nbsspec"

                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public Enum SearchLibraryFiles
        QUAVOVEXBuildingFull
        QUAVOVEXBuildingAbridged
        QUAVOVEXBuildingMinorWorks
        QUAVOVEXBuildingPreliminaries
        QUAVOVEXBuildingUserSpec

        QUAVOVEXLandscape
        QUAVOVEXLandscapePreliminaries
        QUAVOVEXLandscapeUserSpec

        QUAVOVEXEngineeringCore
        QUAVOVEXEngineeringDomestic
        QUAVOVEXEngineeringSpecialist
        QUAVOVEXEngineeringPreliminaries
        QUAVOVEXEngineeringUserSpec

        QUAVOVEXBuildingSA
        QUAVOVEXBuildingSAUserSpec
    End Enum

    ''' <summary>
    ''' Gives the search index file for each library; as in SearchLibraryName, the user-spec members
    ''' give an empty string.
    ''' </summary>
    Public ReadOnly Property SearchLibraryXMLFilename( _
                            ByVal eSearchType As SearchLibraryFiles _
                            ) As String
        Get
            Select Case eSearchType
                Case SearchLibraryFiles.QUAVOVEXBuildingMinorWorks
                    Return "QUAVOVEXSearchMWXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXBuildingAbridged
                    Return "QUAVOVEXSearchIXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXBuildingFull
                    Return "QUAVOVEXSearchSXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXBuildingPreliminaries
                    Return "QUAVOVEXSearchPXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXLandscape
                    Return "QUAVOVEXSearchLXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXLandscapePreliminaries
                    Return "QUAVOVEXSearchLPXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXEngineeringCore
                    Return "QUAVOVEXSearchESCXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXEngineeringDomestic
                    Return "QUAVOVEXSearchESDXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXEngineeringSpecialist
                    Return "QUAVOVEXSearchESSXML.nbssearch"
                Case SearchLibraryFiles.QUAVOVEXEngineeringPreliminaries
                    Return "QUAVOVEXSearchESPXML.nbssearch"

                Case SearchLibraryFiles.QUAVOVEXBuildingSA
                    Return "QUAVOVEXSearchSAXML.nbssearch"

                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Uses the same Building and Landscape codes as the preliminary folders in
    ''' ReturnNewGuidancePath, but keeps separate Full and Abridged codes for Engineering; South
    ''' Africa, Unspecified and Specman all share "Bd_MW".
    ''' </summary>
    Public ReadOnly Property SearchGuidanceExtension() As String
        Get
            Select Case ServiceLevel
                Case ProductServiceLevel.QUAVOVEXBuildingFull
                    Return "Bd_Full"
                Case ProductServiceLevel.QUAVOVEXBuildingAbridged
                    Return "Bd_Abr"
                Case ProductServiceLevel.QUAVOVEXBuildingMinorWorks
                    Return "Bd_MW"
                Case ProductServiceLevel.QUAVOVEXBuildingSA
                    Return "Bd_MW"
                Case ProductServiceLevel.QUAVOVEXLandscape
                    Return "LS"
                Case ProductServiceLevel.NBSESFull
                    Return "ES_Full"
                Case ProductServiceLevel.NBSESAbridged
                    Return "ES_Abr"
                Case Else
                    Return "Bd_MW"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Both Building products give "BLD", and so does every other product, including NotDefined.
    ''' </summary>
    Public ReadOnly Property ProductSelectorSearchParameterValue() As String
        Get
            Select Case m_enProductType
                Case ProductType.QUAVOVEXLandscape
                    Return "LND"
                Case ProductType.QUAVOVEXEngServices
                    Return "ENG"
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return "BLD"
                Case Else
                    Return "BLD"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Starts from the Building key, so products with no case, including NotDefined, read as
    ''' Building.
    ''' </summary>
    Public ReadOnly Property OnlineUpdateProductKey() As String
        Get
            Dim strKey As String = "QUAVOVEXBuilding"
            Select Case m_enProductType
                Case ProductType.QUAVOVEXLandscape
                    strKey = "QUAVOVEXLandscape"
                Case ProductType.QUAVOVEXEngServices
                    strKey = "QUAVOVEXEngineeringServices"
                Case ProductType.QUAVOVEXBuilding
                    strKey = "QUAVOVEXBuilding"
                Case ProductType.QUAVOVEXBuildingSouthAfrica
                    strKey = "QUAVOVEXBuildingSA"
            End Select
            Return strKey
        End Get
    End Property

    ''' <summary>
    ''' Nothing until ApplicationType or ServiceLevelName has stored a name, so callers that
    ''' concatenate it get an empty path segment.
    ''' </summary>
    Public ReadOnly Property ProductRegistryName() As String
        Get
            Return m_strProductRegistryName
        End Get
    End Property

    ''' <summary>
    ''' Translates integer codes into ProductServiceLevel: 0 and 1 both mean Building Full, 6 and 7
    ''' both mean Engineering abridged, -1 resets to Unspecified, and any other value leaves the
    ''' current level unchanged.
    ''' </summary>
    Public WriteOnly Property SetServiceLevel() As Integer
        Set(ByVal vNewValue As Integer)
            Select Case vNewValue
                Case -1
                    m_enServiceLevel = ProductServiceLevel.QUAVOVEXUnspecified
                Case 0
                    m_enServiceLevel = ProductServiceLevel.QUAVOVEXBuildingFull
                Case 1
                    m_enServiceLevel = ProductServiceLevel.QUAVOVEXBuildingFull
                Case 2
                    m_enServiceLevel = ProductServiceLevel.QUAVOVEXBuildingAbridged
                Case 3
                    m_enServiceLevel = ProductServiceLevel.QUAVOVEXBuildingMinorWorks
                Case 4
                    m_enServiceLevel = ProductServiceLevel.QUAVOVEXLandscape
                Case 5
                    m_enServiceLevel = ProductServiceLevel.NBSESFull
                Case 6, 7
                    m_enServiceLevel = ProductServiceLevel.NBSESAbridged
                Case 8
                    m_enServiceLevel = ProductServiceLevel.QUAVOVEXBuildingSA
            End Select
        End Set
    End Property

#End Region


#Region "IS THIS RELEASE / DEV BUILD..."
    Public ReadOnly Property IsRelease() As Boolean
        Get
            Return m_boolIsRelease
        End Get
    End Property

    Public Property HelpFileLocation() As String
        Get
            Return m_strHelpFileLocation
        End Get
        Set(ByVal value As String)
            m_strHelpFileLocation = value
        End Set
    End Property

    Public Property HelpFileName() As String
        Get
            Return m_strHelpFileName
        End Get
        Set(ByVal value As String)
            m_strHelpFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Read by QUAVOVEXPlusFileLocation, which appends a file name straight after it.
    ''' </summary>
    Public Property LibraryLocation() As String
        Get
            Return m_strLibraryLocation
        End Get
        Set(ByVal value As String)
            m_strLibraryLocation = value
        End Set
    End Property

    ''' <summary>
    ''' LibraryLocation must end with a separator because the file name is appended directly. For
    ''' example "C:\Lib\" with Landscape gives "C:\Lib\QUAVOVEXPlus_l.chm". All Building levels and
    ''' Specman share "full", both Engineering levels share "esf", and an unspecified level gives
    ''' "QUAVOVEXPlus_.chm".
    ''' </summary>
    Public ReadOnly Property QUAVOVEXPlusFileLocation() As String
        Get
            Dim strDir As String = ""
            Dim strPath As String = ""
            Select Case ServiceLevel
                Case ProductServiceLevel.QUAVOVEXLandscape
                    strDir = "l"
                Case ProductServiceLevel.QUAVOVEXBuildingMinorWorks, ProductServiceLevel.QUAVOVEXBuildingSA
                    strDir = "full"
                Case ProductServiceLevel.QUAVOVEXBuildingAbridged
                    strDir = "full"
                Case ProductServiceLevel.QUAVOVEXBuildingFull
                    strDir = "full"
                Case ProductServiceLevel.QUAVOVEXSpecman
                    strDir = "full"
                Case ProductServiceLevel.NBSESFull
                    strDir = "esf"
                Case ProductServiceLevel.NBSESAbridged
                    strDir = "esf"
            End Select
            strPath = LibraryLocation & "QUAVOVEXPlus_" & strDir & ".chm"
            Return strPath
        End Get
    End Property

    ''' <summary>
    ''' Returns a page path relative to the help file; several entries share a page, e.g. EditFind,
    ''' EditFindNext and EditReplace all give find_replace.htm, and members with no case, such as
    ''' PrintOptionOne to DOCPImportFromRevit, give an empty string.
    ''' </summary>
    Public ReadOnly Property GetHelpPage(ByVal enHP As HelpPage) As String
        Get
            Select Case enHP
                Case HelpPage.HomePage
                    Return "Panels/help_general_panel.htm"
                Case HelpPage.StartUpPage
                    Return "Panels/Start_A_Specification_Panel.htm"
                Case HelpPage.NavigationGeneral
                    Return "Panels/Document_Navigator_General_Panel.htm"
                Case HelpPage.LibrariesQUAVOVEX
                    Return "Panels/Libraries_QUAVOVEX_Panel.htm"
                Case HelpPage.LibrariesOfficeStandard
                    Return "Panels/Libraries_Office_Standards_Tab_Panel.htm"
                Case HelpPage.LibrariesCurrentSources
                    Return "Panels/Libraries_Current_Sources_Tab_Panel.htm"
                Case HelpPage.LibrariesBrowseTab
                    Return "Panels/Libraries_Browse_Tab_Panel.htm"
                Case HelpPage.LicenceWizard
                    Return "licensing_and_unlocking_the_software.htm"
                Case HelpPage.WorkSectionEditorGeneral
                    Return "Panels/Worksection_Editor_General_Panel.htm"
                Case HelpPage.ClauseDetailsGeneral
                    Return "Panels/Clause_Details_General_Information_Panel.htm"
                Case HelpPage.WorkSectionEditorEditingInserts
                    Return "Panels/Worksection_Editor_Editing_Inserts_Panel.htm"
                Case HelpPage.GuidanceGeneral
                    Return "Panels/Guidance_General_Panel.htm"
                Case HelpPage.QUAVOVEXPlusGeneral
                    Return "Panels/QUAVOVEX_Plus_General_Panel.htm"
                Case HelpPage.GuidanceClauseTab
                    Return "Panels/Guidance_Clause_Tab_Panel.htm"
                Case HelpPage.ToolsOptions
                    Return "optionsfront.htm"
                Case HelpPage.ToolsSpellCheck
                    Return "spellchecker.htm"
                Case HelpPage.ToolsConvertLS
                    Return "converting_an_quavovex_specification_writer_file.htm"
                Case HelpPage.ToolsConvertSW
                    Return "converting_an_quavovex_specification_writer_file.htm"
                Case HelpPage.ToolsConvertSM
                    Return "converting_an_quavovex_specification_manager_file.htm"
                Case HelpPage.ToolsPrintOptions
                    Return "publishing_overview.htm"
                Case HelpPage.ToolsCompactAndRepair
                    Return "compacting_and_reparing_files.htm"
                Case HelpPage.ToolsRemoveSectionLocks
                    Return "removing_section_locks.htm"
                Case HelpPage.InsertNewHeading
                    Return "adding_a_new_heading.htm"
                Case HelpPage.InsertNewClause
                    Return "adding_a_new_clause.htm"
                Case HelpPage.InsertClauseCopy
                    Return "copying_a_clause.htm"
                Case HelpPage.InsertInsertObject
                    Return "importing_information.htm"
                Case HelpPage.ClauseProperties
                    Return "clause_properties.htm"
                Case HelpPage.FileNew
                    Return "creating_a_new_specification.htm"
                Case HelpPage.FileOpen
                    Return "open_an_existing_document.htm"
                Case HelpPage.FileSaveAs
                    Return "saving_your_document.htm"
                Case HelpPage.FilePrintContent
                    Return "printing_content.htm"
                Case HelpPage.FilePrintLayout
                    Return "printing_layout.htm"
                Case HelpPage.FilePrintStyles
                    Return "printing_styles.htm"
                Case HelpPage.FilePrintHeaderFooter
                    Return "printing_headerandfooter.htm"
                Case HelpPage.FileExportWizard
                    Return "exporting.htm"
                Case HelpPage.FileSendTo
                    Return "send_to.htm"
                Case HelpPage.EditFind
                    Return "find_replace.htm"
                Case HelpPage.EditFindNext
                    Return "find_replace.htm"
                Case HelpPage.EditReplace
                    Return "find_replace.htm"
                Case HelpPage.ViewGuidanceManufcaturersIndex
                    Return "Manufacturer’s Index - viewing_and_using_quavovex_plus.htm"
                Case HelpPage.ViewGuidanceQUAVOVEXGuidance
                    Return "QUAVOVEX Guidance - structure_of_guidance.htm"
                Case HelpPage.ViewGuidanceHelp
                    Return "Help - searching_help.htm"
                Case HelpPage.Logon
                    Return "login.htm"
                Case HelpPage.UserAdmin
                    Return "user_admin.htm"
                Case HelpPage.UserGuidance
                    Return "user_guidance_add.htm"
                Case HelpPage.UserGuidanceAdd
                    Return "user_guidance_add.htm"
                Case HelpPage.UserPermissionsWizard
                    Return "user_permissions_navigating.htm"
                Case HelpPage.UserAddNew
                    Return "user_add.htm"
                Case HelpPage.UserChangePassword
                    Return "change_password.htm"
                Case HelpPage.CreateNewRevision
                    Return "create_new_revision.htm"
                Case HelpPage.ValidateWhenTo
                    Return "when_to_validate.htm"
                Case HelpPage.ValidateUpdatingSpec
                    Return "maintaining_specifications.htm"
                Case HelpPage.AddMyProperName
                    Return "user_admin.htm"
                Case HelpPage.WhereIsMyNameUsed
                    Return "loginoverview.htm"
                Case HelpPage.BenefitsOfUserGuidance
                    Return "managinginfouser_guidance.htm"
                Case HelpPage.DocumentPermissionsUserOnly
                    Return "user_permissions_useronly.htm"
                Case HelpPage.DocumentPermissionLevels
                    Return "permission_levels.htm"
                Case HelpPage.DocumentPermissionsNavigating
                    Return "user_permissions_navigating.htm"
                Case HelpPage.ValidateStart
                    Return "validate_start.htm"
                Case HelpPage.ValidateRunning
                    Return "validate_running.htm"
                Case HelpPage.BenefitsOfRevisions
                    Return "revision_benefits.htm"
                Case HelpPage.InformationReuse
                    Return "officesettings_infouse.htm"
                Case HelpPage.OfficeSettingsFileLocations
                    Return "officesettings_fileloc.htm"
                Case HelpPage.OfficeSettingsDocumentPermissions
                    Return "officesettings_docperm.htm"
                Case HelpPage.RemovingEditingRestrictions
                    Return "Overridingeditrestrict.htm"
                Case HelpPage.MoreAboutSoftwareAndDataUpdates
                    Return "z_faq16.htm"
                Case HelpPage.UserGuidanceTypes
                    Return "user_guidance_types.htm"
                Case HelpPage.OfficeStandardsAndInfoReuse
                    Return "Re_using_information.htm"
                Case HelpPage.RenewingUpdatingSubscription
                    Return "renewing_and_updating_the_subscription.htm"
                Case HelpPage.GeneralTabOptions
                    Return "options.htm"
                Case HelpPage.FileLocsTabOptions
                    Return "options_fileloc.htm"
                Case HelpPage.KeepingUpToDateTabOptions
                    Return "options_misc.htm"
                Case HelpPage.OnlineResTabOptions
                    Return "optionsonlineres.htm"
                Case HelpPage.MissingResources
                    Return "z_faq15.htm"
                Case HelpPage.Undo
                    Return "undo_mistakes.htm"
                Case HelpPage.ReportTypes
                    Return "Reporttypes.htm"
                Case HelpPage.QUAVOVEXPlusOnlineInternetIssues
                    Return "NBSinternetissues.htm"
                Case HelpPage.QUAVOVEXPlusOnlineOfficeSettings
                    Return "officesettings_nbsplus.htm"
                Case HelpPage.QUAVOVEXPlusOnlineOptions
                    Return "OptionsQUAVOVEXPlus.htm"
                Case HelpPage.QUAVOVEXPlusOnlineOverView
                    Return "Quavovex_plus_overview.htm"
                Case HelpPage.OnlineUpdating
                    Return "Online_updating.htm"
                Case HelpPage.OfficeSettingsProxy
                    Return "officesettings_proxy.htm"
                Case HelpPage.OfficeSettingsOnlineResources
                    Return "OfficeSettingsOnlineResources.htm"
                Case HelpPage.PrivacyStatement
                    Return "privacy.htm"
                Case HelpPage.QUAVOVEXPerspectiveInformation
                    Return "perspective.htm"
                Case HelpPage.QUAVOVEXPerspectiveShareInformation
                    Return "perspective_Share.htm"
                Case HelpPage.FinancialSummary
                    Return "printing_financial_summary.htm"
                Case HelpPage.CreatingAFinancialSummary
                    Return "printing_creating_financial_summary.htm"
                Case HelpPage.SearchLibrary
                    Return "ClauseSearchQUAVOVEX.htm"
                Case HelpPage.SearchUser
                    Return "ClauseSearchUserSpecs.htm"
                Case Else
                    Return ""
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Members take consecutive values from 0 in declaration order, so inserting one mid-list
    ''' renumbers every member after it, including PrintOptionOne onward.
    ''' </summary>
    Public Enum HelpPage
        HomePage
        StartUpPage
        NavigationGeneral
        LibrariesQUAVOVEX
        LibrariesOfficeStandard
        LibrariesCurrentSources
        LibrariesBrowseTab
        LicenceWizard
        WorkSectionEditorGeneral
        ClauseDetailsGeneral
        WorkSectionEditorEditingInserts
        GuidanceGeneral
        QUAVOVEXPlusGeneral
        GuidanceClauseTab
        ToolsOptions
        ToolsSpellCheck
        ToolsConvertLS
        ToolsConvertSW
        ToolsConvertSM
        ToolsPrintOptions
        ToolsCompactAndRepair
        ToolsRemoveSectionLocks
        InsertNewHeading
        InsertNewClause
        InsertClauseCopy
        InsertInsertObject
        ClauseProperties
        FileNew
        FileOpen
        FileSaveAs
        FilePrintContent
        FilePrintLayout
        FilePrintStyles
        FilePrintHeaderFooter
        FileExportWizard
        FileSendTo
        EditFind
        EditFindNext
        EditReplace
        ViewGuidanceManufcaturersIndex
        ViewGuidanceQUAVOVEXGuidance
        ViewGuidanceHelp
        QUAVOVEXPerspectiveInformation
        QUAVOVEXPerspectiveShareInformation
        Logon
        UserPermissionsWizard
        UserAdmin
        UserGuidance
        UserGuidanceAdd
        UserGuidanceTypes
        UserAddNew
        UserChangePassword
        CreateNewRevision
        ValidateWhenTo
        ValidateUpdatingSpec
        AddMyProperName
        WhereIsMyNameUsed
        BenefitsOfUserGuidance
        DocumentPermissionsUserOnly
        DocumentPermissionLevels
        DocumentPermissionsNavigating
        ValidateStart
        ValidateRunning
        BenefitsOfRevisions
        InformationReuse
        OfficeSettingsFileLocations
        OfficeSettingsDocumentPermissions
        RemovingEditingRestrictions
        MoreAboutSoftwareAndDataUpdates
        OfficeStandardsAndInfoReuse
        RenewingUpdatingSubscription
        GeneralTabOptions
        FileLocsTabOptions
        KeepingUpToDateTabOptions
        OnlineResTabOptions
        MissingResources
        Undo
        ReportTypes
        QUAVOVEXPlusOnlineOverView
        QUAVOVEXPlusOnlineOptions
        QUAVOVEXPlusOnlineOfficeSettings
        QUAVOVEXPlusOnlineInternetIssues
        OnlineUpdating
        OfficeSettingsProxy
        OfficeSettingsOnlineResources
        PrivacyStatement
        CreatingAFinancialSummary
        FinancialSummary
        SearchLibrary
        SearchUser
        ' Names the print and export options of other parts use.
        PrintOptions = ToolsPrintOptions
        SaveAsToFormat = FileSaveAs
        SpecificationPrintingFinancialSummary = FinancialSummary
        DocumentPublisherFinancialSummary = FinancialSummary
        ''' <summary>
        ''' Continues numbering right after SearchUser, so PrintOptionOne to DOCPImportFromRevit get
        ''' values that clash with no page above; aliases such as PrintOptions share their target's
        ''' value and so return the same page from GetHelpPage.
        ''' </summary>
        PrintOptionOne = SearchUser + 1
        PrintOptionTwo
        PrintOptionThree
        PrintOptionFour
        DOCPImportFromRevit
    End Enum

    ''' <summary>
    ''' -1 is matched as a plain number alongside the named statuses and, like smvsNotValidated,
    ''' shows as an empty string; any unlisted value shows "-".
    ''' </summary>
    Public ReadOnly Property ValidateText(ByVal valType As SpecData2.smValidateStatus) As String
        Get
            Select Case valType
                Case SpecData2.smValidateStatus.smvsNotValidated
                    Return ""
                Case -1
                    Return ""
                Case SpecData2.smValidateStatus.smvsRequired
                    Return "Required"
                Case SpecData2.smValidateStatus.smvsCannotOpenLinkedFile
                    Return "Cannot open linked file"
                Case SpecData2.smValidateStatus.smvsCannotFindLinkedSection
                    Return "Cannot find linked section"
                Case SpecData2.smValidateStatus.smvsUpToDate
                    Return "Up to date"
                Case SpecData2.smValidateStatus.smvsOutOfDate
                    Return "Linked section older than current"
                Case SpecData2.smValidateStatus.smvsInProgress
                    Return "In progress"
                Case Else
                    Return "-"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Built from the folder of the executing assembly, so it follows where the assembly was loaded
    ''' from, not the working directory; the result ends with a backslash.
    ''' </summary>
    Public ReadOnly Property GlobalResourcesPath() As String
        Get
            Dim strPath As String = Reflection.Assembly.GetExecutingAssembly.Location
            Dim file As System.IO.FileInfo = New System.IO.FileInfo(strPath)
            strPath = file.Directory.FullName
            Return strPath & "\Resources\"
        End Get
    End Property

    ''' <summary>
    ''' Creates the folder on first use; a failed creation is swallowed, so the returned path may
    ''' not exist and callers still meet any IO error when they use it.
    ''' </summary>
    Public ReadOnly Property GlobalSpecPath() As String
        Get
            'determine the path to MyDocuments
            Dim strMyDocumentsLocation As String = ""
            strMyDocumentsLocation = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            ' With no registry name the product segment is empty, e.g.
            ' "...\Documents\\Specifications\".
            Dim strSpecPath As String = strMyDocumentsLocation & "\" & m_strProductRegistryName & "\Specifications\"
            If IO.Directory.Exists(strSpecPath) Then
                Return strSpecPath
            Else
                Try
                    IO.Directory.CreateDirectory(strSpecPath)
                Catch ex As Exception
                End Try
            End If
            Return strSpecPath
        End Get
    End Property


    ''' <summary>
    ''' Same create-if-missing pattern as GlobalSpecPath, for a Prelims subfolder.
    ''' </summary>
    Public ReadOnly Property GlobalPrelimsPath() As String
        Get
            'determine the path to MyDocuments
            Dim strMyDocumentsLocation As String = ""
            strMyDocumentsLocation = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim strPrelimsPath As String = strMyDocumentsLocation & "\" & m_strProductRegistryName & "\Prelims\"
            If IO.Directory.Exists(strPrelimsPath) Then
                Return strPrelimsPath
            Else
                Try
                    IO.Directory.CreateDirectory(strPrelimsPath)
                Catch ex As Exception
                End Try
            End If
            Return strPrelimsPath
        End Get
    End Property

    ''' <summary>
    ''' Lives beside the assembly rather than under My Documents, and unlike those folders it is
    ''' never created here.
    ''' </summary>
    Public ReadOnly Property GlobalOfficeStandardsPath() As String
        Get
            Dim strPath As String = Reflection.Assembly.GetExecutingAssembly.Location
            Dim file As System.IO.FileInfo = New System.IO.FileInfo(strPath)
            strPath = file.Directory.FullName
            Return strPath & "\Office Standards\"
        End Get
    End Property

    ''' <summary>
    ''' Same create-if-missing pattern as GlobalSpecPath, for the Compaction Recovery subfolder.
    ''' </summary>
    Public ReadOnly Property GlobalCompactionRecoveryDirectory() As String
        Get
            'determine the path to MyDocuments
            Dim strMyDocumentsLocation As String = ""
            strMyDocumentsLocation = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim strCompactionPath As String = strMyDocumentsLocation & "\" & m_strProductRegistryName & "\Compaction Recovery\"
            If IO.Directory.Exists(strCompactionPath) Then
                Return strCompactionPath
            Else
                Try
                    IO.Directory.CreateDirectory(strCompactionPath)
                Catch ex As Exception
                End Try
            End If
            Return strCompactionPath
        End Get
    End Property

    ''' <summary>
    ''' With no argument or NotDefined it names the current product; unmapped products give an empty
    ''' string.
    ''' </summary>
    Public Function GetProductName(Optional ByVal prodType As ProductType = ProductType.NotDefined) As String
        If prodType = ProductType.NotDefined Then prodType = m_enProductType
        ' Bed of Structural
        If g_bIsStructural = True Then
            ' Checked after prodType is resolved, so even an explicit product argument is reported
            ' as Structural.
            Return "QUAVOVEX Structural"
        End If
        Select Case prodType
            Case ProductType.QUAVOVEXLandscape
                Return "QUAVOVEX Landscape"
            Case ProductType.QUAVOVEXEngServices
                Return "QUAVOVEX Engineering Services"
            Case ProductType.QUAVOVEXBuilding
                Return "QUAVOVEX Building"
            Case ProductType.QUAVOVEXBuildingSouthAfrica
                Return "QUAVOVEX Building SA"
            Case ProductType.QUAVOVEXPerspective
                Return "QUAVOVEX"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Index-matched with GetQUAVOVEXScheduleGroupKeys: title 0 belongs to key "E", title 1 to "M"
    ''' and title 2 to "Z". Change both arrays together.
    ''' </summary>
    Public Function GetQUAVOVEXScheduleGroupTitles() As String()
        Dim arrTitles(2) As String
        arrTitles(0) = "Electrical Schedules"
        arrTitles(1) = "Mechanical Schedules"
        arrTitles(2) = "General Schedules"
        Return arrTitles
    End Function

    Public Function GetQUAVOVEXScheduleGroupKeys() As String()
        Dim arrTitles(2) As String
        arrTitles(0) = "E"
        arrTitles(1) = "M"
        arrTitles(2) = "Z"
        Return arrTitles
    End Function

    ''' <summary>
    ''' Gives the licence and registry base name for the current product; Building returns a legacy
    ''' name when the installation was marked as originally SpecMan or SpecWriter, unless
    ''' bForceNewLicenceName asks for the current name, and South Africa shares the Building name.
    ''' </summary>
    Public Function GetProductLicFileName( _
                Optional ByVal bForceNewLicenceName As Boolean = False _
                ) As String
        'used to create registry references...
        Select Case m_enProductType
            Case ProductType.QUAVOVEXLandscape
                Return "QUAVOVEXLand2"
            Case ProductType.QUAVOVEXEngServices
                Return "NBSES"
            Case ProductType.QUAVOVEXBuildingSouthAfrica
                Return "NBSBUILD"
            Case ProductType.QUAVOVEXBuilding
                If Not bForceNewLicenceName AndAlso m_bOriginallySpecMan Then
                    Return "NBSSM5"
                ElseIf Not bForceNewLicenceName AndAlso m_bOriginallySpecWriter Then
                    Return "NBSSW2"
                Else
                    Return "NBSBUILD"
                End If
            Case Else
                Return ""
        End Select
    End Function

    Public Function GetProductID() As Integer
        'used to create registry references...
        Select Case m_enProductType
            Case ProductType.QUAVOVEXLandscape
                Return 934
            Case ProductType.QUAVOVEXEngServices
                Return 271
            Case ProductType.QUAVOVEXBuilding
                Return 327
            Case ProductType.QUAVOVEXBuildingSouthAfrica
                Return 328
            Case Else
                ' Nothing converts to 0 for an Integer, so products without an ID give 0.
                Return Nothing
        End Select
    End Function

    Public Function GetSecurityFilename() As String
        'used to create security filename...
        Return "security.sms"
    End Function


    ''' <summary>
    ''' Parameterised property used like a function; with no argument it reads the current product.
    ''' Building and South Africa share every extension, and unmapped products give an empty string,
    ''' which callers using EndsWith must allow for.
    ''' </summary>
    Public ReadOnly Property GetFileExtSpec( _
            Optional ByVal enPType As ProductType = ProductType.NotDefined _
            ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".spec"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lspec"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esspec"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property GetOldFileExtSpec() As String
        'needed to stop long filenames invalidating older binary formats...
        Get
            Return ".smp"
        End Get
    End Property

    ''' <summary>
    ''' Office-standard counterpart of GetFileExtSpec with the same defaulting and empty-string
    ''' rules.
    ''' </summary>
    Public ReadOnly Property GetFileExtOffStnds( _
            Optional ByVal enPType As ProductType = ProductType.NotDefined _
            ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".stdspec"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lstdspec"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esstdspec"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Library counterpart of GetFileExtSpec with the same defaulting and empty-string rules.
    ''' </summary>
    Public ReadOnly Property GetFileExtLib( _
             Optional ByVal enPType As ProductType = ProductType.NotDefined _
             ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".nbsspec"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lnbsspec"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esnbsspec"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Preliminaries counterpart of GetFileExtSpec with the same defaulting and empty-string rules.
    ''' </summary>
    Public ReadOnly Property GetFileExtPrelim( _
            Optional ByVal enPType As ProductType = ProductType.NotDefined _
            ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".prlm"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lprlm"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esprlm"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Preliminaries office-standard extension, with the same defaulting and empty-string rules as
    ''' GetFileExtSpec.
    ''' </summary>
    Public ReadOnly Property GetFileExtPrelimOffStnds( _
            Optional ByVal enPType As ProductType = ProductType.NotDefined _
            ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".stdprlm"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lstdprlm"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esstdprlm"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Preliminaries library extension, with the same defaulting and empty-string rules as
    ''' GetFileExtSpec.
    ''' </summary>
    Public ReadOnly Property GetFileExtPrelimLib( _
            Optional ByVal enPType As ProductType = ProductType.NotDefined _
            ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".nbsprlm"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lnbsprlm"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esnbsprlm"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property GetFileExtCSSSpec() As String
        Get
            Return ".xml"
        End Get
    End Property

    Public ReadOnly Property DefaultCSSSpecFilename() As String
        Get
            'changed name for all products to match product key...
            Return "officeprintsettings"
        End Get
    End Property


    ''' <summary>
    ''' Joins the nbso file prefix, resFilePath, the query marker and the ASCII folder with
    ''' filetitle, adding no separators or escaping of its own, so both inputs must already be in
    ''' their final form.
    ''' </summary>
    Public Function GetSSPath( _
                ByVal resFilePath As String, _
                ByVal filetitle As String _
                ) As String
        Return "nbso://file/" & _
                resFilePath & "?p=" & _
                "ASCII//" & _
                filetitle
    End Function

    ''' <summary>
    ''' Hides firefighting, maintenance instructions and the Part A to E library guidance; every
    ''' other value, including any not named here, counts as visible.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function IsVisibleUserGuidanceType(ByVal smt As Global.SpecData2.smGuidanceType) As Boolean

        Select Case smt
            Case SpecData2.smGuidanceType.smguQUAVOVEXPlus_Firefighting, SpecData2.smGuidanceType.smguQUAVOVEXPlusMaintenanceInstructions
                Return False
            Case SpecData2.smGuidanceType.smguQUAVOVEXLibrary_PartAGuidance, SpecData2.smGuidanceType.smguQUAVOVEXLibrary_PartBGuidance, SpecData2.smGuidanceType.smguQUAVOVEXLibrary_PartCGuidance, SpecData2.smGuidanceType.smguQUAVOVEXLibrary_PartDGuidance, SpecData2.smGuidanceType.smguQUAVOVEXLibrary_PartEGuidance
                Return False

            Case SpecData2.smGuidanceType.smguQUAVOVEXPlusMiscellaneous
                Return True

            Case Else
                Return True
        End Select


    End Function

#End Region


    Public Property IsProduction() As Boolean
        Get
            Return m_boolIsProduction
        End Get
        Set(ByVal Value As Boolean)
            m_boolIsProduction = Value
        End Set
    End Property

    Public Property IsQuavovexSpecXFile() As Boolean
        Get
            Return m_bIsQUAVOVEXSpecXFile
        End Get
        Set(ByVal value As Boolean)
            m_bIsQUAVOVEXSpecXFile = value
        End Set
    End Property

    ''' <summary>
    ''' The getter turns Nothing into an empty string, so callers can read Length without a null
    ''' check, as ReturnLibraryServiceLevelLetter does.
    ''' </summary>
    Public Property SpecXFileName() As String
        Get
            If Not String.IsNullOrEmpty(m_strSpecXFileName) Then
                Return m_strSpecXFileName
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            m_strSpecXFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Same Nothing-to-empty rule as SpecXFileName.
    ''' </summary>
    Public Property SpecXPropValsFileName() As String
        Get
            If Not String.IsNullOrEmpty(m_strSpecXPropValsFileName) Then
                Return m_strSpecXPropValsFileName
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            m_strSpecXPropValsFileName = value
        End Set
    End Property

    Public Property AreGCWLibrariesAllowed() As Boolean
        Get
            Return m_boolAreGCWLibrariesAllowed
        End Get
        Set(ByVal value As Boolean)
            m_boolAreGCWLibrariesAllowed = value
        End Set
    End Property


    ''' <summary>
    ''' Linear, case-insensitive search; a Nothing list gives False. userID must not be Nothing
    ''' while the list has entries, because ToLower is called on it.
    ''' </summary>
    Public Function IsUserNewAdmin(ByVal userID As String) As Boolean
        Dim boolNewAdmin As Boolean = False
        If m_NewAdminUsers Is Nothing = False Then
            For intTmp As Integer = 0 To m_NewAdminUsers.Length - 1
                If m_NewAdminUsers(intTmp).ToLower = userID.ToLower Then
                    boolNewAdmin = True
                    Exit For
                End If
            Next
        End If
        Return boolNewAdmin
    End Function

    ''' <summary>
    ''' Same search as IsUserNewAdmin, over the new-user list.
    ''' </summary>
    Public Function IsUserNew(ByVal userID As String) As Boolean
        Dim boolNew As Boolean = False
        If m_NewUsers Is Nothing = False Then
            For intTmp As Integer = 0 To m_NewUsers.Length - 1
                If m_NewUsers(intTmp).ToLower = userID.ToLower Then
                    boolNew = True
                    Exit For
                End If
            Next
        End If
        Return boolNew
    End Function


    ''' <summary>
    ''' Appends by growing the array one slot; existing entries are not checked, so the same ID can
    ''' be stored twice and UnsetNewUserAdmin then removes only the first copy.
    ''' </summary>
    Public Sub SetNewUserAdmin(ByVal userID As String)
        Dim intCurrentSize As Integer = 0
        If m_NewAdminUsers Is Nothing = False Then
            intCurrentSize = m_NewAdminUsers.Length
        End If
        ' With no array yet intCurrentSize is 0 and ReDim creates a one-element array; otherwise
        ' an upper bound equal to the old length adds exactly one slot.
        ReDim Preserve m_NewAdminUsers(intCurrentSize)
        m_NewAdminUsers(intCurrentSize) = userID
    End Sub

    ''' <summary>
    ''' Same append pattern as SetNewUserAdmin, for the new-user list.
    ''' </summary>
    Public Sub AddNewUser(ByVal userID As String)
        Dim intCurrentSize As Integer = 0
        If m_NewUsers Is Nothing = False Then
            intCurrentSize = m_NewUsers.Length
        End If
        ReDim Preserve m_NewUsers(intCurrentSize)
        m_NewUsers(intCurrentSize) = userID
    End Sub

    ''' <summary>
    ''' Removes the first case-insensitive match by shifting later entries left and shrinking the
    ''' array by one, so the order of the rest is kept; an unknown ID leaves the list untouched.
    ''' </summary>
    Public Sub UnsetNewUserAdmin(ByVal userID As String)
        Dim blnFound As Boolean = False
        Dim intTmp As Integer
        Dim intIndex As Integer
        If m_NewAdminUsers Is Nothing = False Then
            For intTmp = 0 To m_NewAdminUsers.Length - 1
                If m_NewAdminUsers(intTmp).ToLower = userID.ToLower Then
                    intIndex = intTmp
                    blnFound = True
                    Exit For
                End If
            Next
            If blnFound Then
                m_NewAdminUsers(intIndex) = ""
                ' Example: removing "b" from ["a","b","c"] copies "c" into index 1, giving
                ' ["a","c","c"], and the ReDim below trims it to ["a","c"].
                For intTmp = intIndex To m_NewAdminUsers.Length - 1
                    If intTmp + 1 <= m_NewAdminUsers.Length - 1 Then
                        m_NewAdminUsers(intTmp) = m_NewAdminUsers(intTmp + 1)
                    End If
                Next
                ' Length - 2 is the new upper bound; removing the only entry gives ReDim to -1,
                ' which leaves a zero-length array rather than Nothing.
                Dim intCurrentSize As Integer = m_NewAdminUsers.Length - 2
                ReDim Preserve m_NewAdminUsers(intCurrentSize)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the ID from the new-user list the same way UnsetNewUserAdmin does, then also drops
    ''' it from the admin list.
    ''' </summary>
    Public Sub RemoveNewUser(ByVal userID As String)
        Dim blnFound As Boolean = False
        Dim intTmp As Integer
        Dim intIndex As Integer
        If m_NewUsers Is Nothing = False Then
            For intTmp = 0 To m_NewUsers.Length - 1
                If m_NewUsers(intTmp).ToLower = userID.ToLower Then
                    intIndex = intTmp
                    blnFound = True
                    Exit For
                End If
            Next
            If blnFound Then
                m_NewUsers(intIndex) = ""
                For intTmp = intIndex To m_NewUsers.Length - 1
                    If intTmp + 1 <= m_NewUsers.Length - 1 Then
                        m_NewUsers(intTmp) = m_NewUsers(intTmp + 1)
                    End If
                Next
                Dim intCurrentSize As Integer = m_NewUsers.Length - 2
                ReDim Preserve m_NewUsers(intCurrentSize)
            End If
            ' Sits inside the check that the new-user list exists, so the admin entry is cleared
            ' whenever that list exists, even if the ID was not in it, and never while the list is
            ' Nothing.
            If IsUserNewAdmin(userID) Then
                UnsetNewUserAdmin(userID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the list view's subitem-image extended style on or off through Win32 messages and,
    ''' when turning it on, sets the image index of one cell; the style belongs to the whole
    ''' control, so turning it off affects every row.
    ''' </summary>
    Public Sub SetLVSubImages( _
                            ByRef LV As System.Windows.Forms.ListView, _
                            ByVal lvIndex As Integer, _
                            ByVal Column As Integer, _
                            ByVal Image As Integer, _
                            ByVal SubImagesOn As Boolean, _
                            Optional ByVal centerAlign As Boolean = False _
                        )
        Dim lngScreenPointer As IntPtr = IntPtr.Zero
        Dim ptrItem As IntPtr
        Dim lngStyleHold As Integer
        Dim lngStyleNew As IntPtr
        Dim ptrItemIndex As IntPtr
        Dim WParam As IntPtr = IntPtr.Zero
        Dim LVI As LVITEM
        ' Used to zero These variables
        WParam = New IntPtr(0)
        Dim pInt32 As IntPtr = IntPtr.Zero
        pInt32 = New IntPtr(0)

        LVI = Nothing

        ' Reads the current extended style first so that only the subitem-image bit changes and
        ' every other style bit is written back as it was.
        lngScreenPointer = SendMessage(LV.Handle.ToInt32, LVM_GETEXTENDEDLISTVIEWSTYLE, WParam, pInt32)
        lngStyleHold = lngScreenPointer.ToInt32

        If SubImagesOn = True Then

            ' Add style
            lngStyleHold = lngStyleHold Or LVS_EX_SUBITEMIMAGES
        Else

            ' Remove style
            lngStyleHold = lngStyleHold And (Not LVS_EX_SUBITEMIMAGES)
        End If

        'Make the change
        lngStyleNew = New IntPtr(lngStyleHold)
        SendMessage(LV.Handle.ToInt32, LVM_SETEXTENDEDLISTVIEWSTYLE, WParam, lngStyleNew)
        If SubImagesOn = True Then
            'Now set the subitem of the listitem
            LVI.mask = LVIF_IMAGE
            LVI.iSubItem = Column 'this is the number of the corresponding item that the image will display in.
            LVI.iItem = lvIndex
            LVI.iImage = Image
            ptrItemIndex = New IntPtr(lvIndex)
            ' The structure is copied into unmanaged memory because SendMessage takes a raw
            ' pointer; the block is freed as soon as the call returns, since SendMessage does not
            ' return until the control has handled the message.
            ptrItem = Runtime.InteropServices.Marshal.AllocCoTaskMem(Runtime.InteropServices.Marshal.SizeOf(LVI))

            ' False because the block is freshly allocated and holds no earlier structure whose
            ' contents would need releasing.
            Runtime.InteropServices.Marshal.StructureToPtr(LVI, ptrItem, False)
            lngScreenPointer = SendMessage(LV.Handle.ToInt32, LVM_SETITEM, ptrItemIndex, ptrItem)

            Runtime.InteropServices.Marshal.FreeCoTaskMem(ptrItem)
        End If


    End Sub


    ''' <summary>
    ''' Nine characters Windows does not allow in file names; the doubled quote in the literal is
    ''' one quote character. IsDocumentTitleValid rejects any title that contains one of them.
    ''' </summary>
    Public Const PROTECTED_FILE_NAME_CHARACTERS As String = "\/:*?""<>|"

    ''' <summary>
    ''' Caches that TextIsValid builds on first use; a value stored here from outside is used as it
    ''' stands, and because VB's = treats Nothing as equal to an empty string, both start out as not
    ''' yet built.
    ''' </summary>
    Public m_strPunctuation As String
    Public m_strSymbols As String

    ''' <summary>
    ''' Strips the ZZZ prefix from a display text in place, e.g. "ZZZGeneral" becomes "General";
    ''' text of three characters or fewer, such as "ZZZ" itself, is left as it is, and Option
    ''' Compare Text makes "zzz" match too.
    ''' </summary>
    Public Sub GetScheduleDisplayKey(ByRef strDisplayText As String)

        If strDisplayText.Length > 3 Then

            Dim strTest As String
            strTest = Left(strDisplayText, 3)

            If strTest = ScheduleGroupKeyPrefix Then
                strDisplayText = Right(strDisplayText, strDisplayText.Length - 3)
            End If

        End If

    End Sub

    Public ReadOnly Property ScheduleGroupKeyPrefix() As String
        Get
            Return "ZZZ"
        End Get
    End Property

    Public ReadOnly Property GetExcelErrorMessage() As String
        Get
            Return "You must have Microsoft Excel 97 or higher installed to view schedules."
        End Get
    End Property

    ''' <summary>
    ''' Hands path to the Windows shell, so it can be a program, a document opened by its associated
    ''' application or a web address; True only means the start call did not throw.
    ''' </summary>
    Public Function LaunchExternalApp(ByVal path As String, Optional ByVal bShowErrorMessage As Boolean = True, Optional ByRef objException As Exception = Nothing) As Boolean
        Dim objProcess As System.Diagnostics.Process = New System.Diagnostics.Process()
        Try
            objProcess.StartInfo.FileName = path
            objProcess.StartInfo.UseShellExecute = True
            objProcess.StartInfo.CreateNoWindow = False
            objProcess.Start()
            Return True
        Catch ex As Exception
            ' The exception goes back through the ByRef parameter whether or not a message box is
            ' shown, so callers can handle it silently with bShowErrorMessage set to False.
            objException = ex

            If bShowErrorMessage Then
                MessageBox.Show(ex.Message, GetProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        Finally
            ' Disposing the Process object releases only this process's handle to it; the launched
            ' program keeps running.
            objProcess.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Picks the embedded icon for the current product, with structural mode taking priority; South
    ''' Africa and unmapped products use the Building icon, and Nothing comes back when the resource
    ''' is not embedded.
    ''' </summary>
    Public Function GetFormIcon() As Drawing.Icon
        Dim objAssembly As System.Reflection.Assembly
        Dim objStream As System.IO.Stream
        Dim strIconFileName As String
        Select Case ApplicationType
            Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                strIconFileName = "quavovex_building.ico"
            Case ProductType.QUAVOVEXEngServices
                strIconFileName = "quavovex_engineering-services.ico"
            Case ProductType.QUAVOVEXLandscape
                strIconFileName = "quavovex_landscape.ico"
            Case ProductType.QUAVOVEXPerspective
                strIconFileName = "quavovex_perspective.ico"
            Case Else
                strIconFileName = "quavovex_building.ico"
        End Select
        If g_bIsStructural = True Then
            strIconFileName = "quavovex_structural.ico"
        End If

        objAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' Resources are looked up as "MelreRix." plus the file name, so the icon must be embedded
        ' under exactly that name.
        objStream = objAssembly.GetManifestResourceStream("MelreRix." & strIconFileName)
        If objStream Is Nothing Then Return Nothing
        Dim objIcon As New Drawing.Icon(objStream)
        Return objIcon
    End Function

    Public Structure sttLinkInfo
        Public LinkText As String
        Public LinkURL As String
        Public LinkType As LinkTypes


        Public Sub New(ByVal strLinkText As String, ByVal strLinkUrl As String, Optional ByVal objLinkType As LinkTypes = LinkTypes.HelpLink)
            LinkText = strLinkText
            LinkURL = strLinkUrl
            LinkType = objLinkType
        End Sub
    End Structure

    ''' <summary>
    ''' Shows the product's own modal message form and translates its outcome: unless the form
    ''' closes with OK the result is Cancel, and the don't-show-again answer is written back only
    ''' when bDontShowMe was requested and the form returned OK.
    ''' </summary>
    Public Function QUAVOVEXMsgBox(ByVal strStandardMessage As String, _
                                Optional ByVal nMsgBoxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                                Optional ByVal strTitle As String = "", _
                                Optional ByVal strExtraMessage As String = "", _
                                Optional ByVal arrLinkInfo() As sttLinkInfo = Nothing, _
                                Optional ByVal bDontShowMe As Boolean = False, _
                                Optional ByRef bDontShowMeResult As Boolean = False, _
                                Optional ByVal bShowHelp As Boolean = False, _
                                Optional ByVal strHelpLink As String = "", _
                                Optional ByVal strCustomYesText As String = "", _
                                Optional ByVal strCustomNoText As String = "", _
                                Optional ByVal bCenterToScreen As Boolean = False _
                            ) As DialogResult
        Dim objResult As DialogResult = DialogResult.Cancel
        If strTitle = "" Then
            ' An empty title falls back to the product name, which follows structural mode.
            strTitle = GetProductName()
        End If
        Dim objWindow As New frmQUAVOVEXMsgBox(strStandardMessage, _
                                            nMsgBoxStyle, _
                                            strTitle, _
                                            strExtraMessage, _
                                            arrLinkInfo, _
                                            bDontShowMe, _
                                            bShowHelp, _
                                            strHelpLink, _
                                            strCustomYesText, _
                                            strCustomNoText, _
                                            bCenterToScreen, _
                                            False)
        If objWindow.ShowDialog = DialogResult.OK Then
            ' The answer comes from the form's own QUAVOVEXDialogResult property, not from the
            ' value ShowDialog returned.
            objResult = objWindow.QUAVOVEXDialogResult
            If bDontShowMe Then
                bDontShowMeResult = objWindow.DontShowMeAgain
            End If
        End If
        ' Disposed explicitly because a form shown with ShowDialog is only hidden, not disposed,
        ' when it closes.
        objWindow.Dispose()
        Return objResult
    End Function

    ''' <summary>
    ''' Don't-show-again and remember-password preferences; all start False, are held only in these
    ''' fields and are exposed through the plain properties below.
    ''' </summary>
    Private m_bDontShowClauseLockingOS As Boolean = False
    Private m_bDontShowClauseLockingUser As Boolean = False
    Private m_bDontShowCreateRevision As Boolean = False
    Private m_bDontShowValidateTab As Boolean = False
    Private m_bDontShowValidateDriver As Boolean = False
    Private m_bDontShowReportsTab As Boolean = False

    Private m_bRememberMyPassword As Boolean = False

    Private m_bDontShowUndoWarning As Boolean = False
    Private m_bDontShowOnlineUpdateMessage As Boolean = False
    Private m_bDontShowPrelimMissingMessage As Boolean = False


    Public Property DontShowClauseLockingOS() As Boolean
        Get
            Return m_bDontShowClauseLockingOS
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowClauseLockingOS = Value
        End Set

    End Property

    Public Property DontShowClauseLockingUser() As Boolean
        Get
            Return m_bDontShowClauseLockingUser
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowClauseLockingUser = Value
        End Set

    End Property
    Public Property DontShowCreateRevision() As Boolean
        Get
            Return m_bDontShowCreateRevision
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowCreateRevision = Value
        End Set
    End Property

    Public Property DontShowValidateTab() As Boolean
        Get
            Return m_bDontShowValidateTab
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowValidateTab = Value
        End Set
    End Property

    Public Property DontShowValidateDriver() As Boolean
        Get
            Return m_bDontShowValidateDriver
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowValidateDriver = Value
        End Set
    End Property

    Public Property DontShowReportsTab() As Boolean
        Get
            Return m_bDontShowReportsTab
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowReportsTab = Value
        End Set
    End Property

    Public Property RememberMyPassword() As Boolean
        Get
            Return m_bRememberMyPassword
        End Get
        Set(ByVal Value As Boolean)
            m_bRememberMyPassword = Value
        End Set
    End Property

    Public Property DontShowUndoWarning() As Boolean
        Get
            Return m_bDontShowUndoWarning
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowUndoWarning = Value
        End Set
    End Property

    Public Property DontShowOnlineUpdateMessage() As Boolean
        Get
            Return m_bDontShowOnlineUpdateMessage
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowOnlineUpdateMessage = Value
        End Set
    End Property

    Public Property DontShowPrelimMissingMessage() As Boolean
        Get
            Return m_bDontShowPrelimMissingMessage
        End Get
        Set(ByVal Value As Boolean)
            m_bDontShowPrelimMissingMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up strResName under the same "MelreRix." prefix as GetFormIcon and returns Nothing
    ''' when it is not embedded. The stream is left open, since a Bitmap built from a stream needs
    ''' that stream for its whole lifetime.
    ''' </summary>
    Public Function GetResourceImage(ByVal strResName As String) As Bitmap
        Dim objAssembly As System.Reflection.Assembly
        Dim objStream As System.IO.Stream
        objAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        objStream = objAssembly.GetManifestResourceStream("MelreRix." & strResName)
        If objStream Is Nothing Then Return Nothing
        Dim objImage As New Bitmap(objStream)
        Return objImage
    End Function

    ''' <summary>
    ''' Matches the lower-cased path against the current product's spec, library and office-standard
    ''' extensions, which are all lower case. When the current product has none, each extension is
    ''' an empty string, EndsWith("") is True, and every non-empty path counts as a spec.
    ''' </summary>
    Public Function IsSpec(ByVal strFilePath As String) As Boolean
        If strFilePath = "" Then Return False
        strFilePath = strFilePath.ToLower
        Dim strExt As String = modPublicValues.GetFileExtSpec(m_enProductType)
        'First check to see if the file is an open standard
        If strFilePath.EndsWith(strExt) = True Then
            Return True
        End If
        'Check to see if it is a normal specification
        strExt = modPublicValues.GetFileExtLib(m_enProductType)
        If strFilePath.EndsWith(strExt) = True Then
            Return True
        End If
        'Check to see if it is a guidance specification
        strExt = modPublicValues.GetFileExtOffStnds(m_enProductType)
        If strFilePath.EndsWith(strExt) = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same rules as IsSpec, using the three preliminaries extensions.
    ''' </summary>
    Public Function IsPrelims(ByVal strFilePath As String) As Boolean
        If strFilePath = "" Then Return False
        strFilePath = strFilePath.ToLower
        'First check to see if the file is an open standard
        Dim strExt As String = modPublicValues.GetFileExtPrelim(m_enProductType)
        If strFilePath.EndsWith(strExt) = True Then
            Return True
        End If
        'Check to see if it is a normal specification
        strExt = modPublicValues.GetFileExtPrelimLib(m_enProductType)
        If strFilePath.EndsWith(strExt) = True Then
            Return True
        End If
        'Check to see if it is a guidance specification
        strExt = modPublicValues.GetFileExtPrelimOffStnds(m_enProductType)
        If strFilePath.EndsWith(strExt) = True Then
            Return True
        End If
        Return False
    End Function

#Region "MESSAGE BOX STRINGS"

    ''' <summary>
    ''' Pass-throughs to modQUAVOVEXMsgBoxStrings, which is Friend; these properties make the texts
    ''' public.
    ''' </summary>
    Public ReadOnly Property GetQUAVOVEXMsgCurrentSourceNotFoundStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.CurrentSourceNotFoundStandard
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgCurrentSourceNotFoundExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.CurrentSourceNotFoundExtra
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutValidateDriverStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutValidateDriverStandard
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutValidateDriverExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutValidateDriverExtra
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutRevisionsStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutRevisionsStandard
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutRevisionsExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutRevisionsExtra
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgRemoveEditingRestrictionsStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.RemoveEditingRestrictionsStandard
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgRemoveEditingRestrictionsExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.RemoveEditingRestrictionsExtra
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutValidateTabStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutValidateTabStandard
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutValidateTabExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutValidateTabExtra
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutReportsTabStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutReportsTabStandard
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgAboutReportsTabExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.AboutReportsTabExtra
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgOSLockedWarningStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.OSLockedWarningStandard
        End Get
    End Property

    Public ReadOnly Property GetQUAVOVEXMsgOSLockedWarningExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.OSLockedWarningExtra
        End Get
    End Property
    Public ReadOnly Property GetQUAVOVEXMsgUserLockedWarningStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.UserLockedWarningStandard
        End Get
    End Property
    Public ReadOnly Property GetQUAVOVEXMsgUserLockedWarningExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.UserLockedWarningExtra
        End Get
    End Property
    Public ReadOnly Property GetQUAVOVEXMsgOSAndUserLockedWarningStandard() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.OSAndUserLockedWarningStandard
        End Get
    End Property
    Public ReadOnly Property GetQUAVOVEXMsgOSAndUserLockedWarningExtra() As String
        Get
            Return modQUAVOVEXMsgBoxStrings.OSAndUserLockedWarningExtra
        End Get
    End Property

    Public Property DisableRemoveEditingRestrictions() As Boolean
        Get
            Return m_bDisableRemoveEditingRestrictions
        End Get
        Set(ByVal value As Boolean)
            m_bDisableRemoveEditingRestrictions = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Only forward slashes are replaced, e.g. "A/B:C" becomes "A-B:C"; the other characters in
    ''' PROTECTED_FILE_NAME_CHARACTERS pass through unchanged.
    ''' </summary>
    Public Function ReturnLegalFileName(ByVal value As String) As String
        'Description:
        'Returns a filename that is valid for the file system
        value = value.Replace("/", "-")
        Return value
    End Function

    Public Property IsWindows98() As Boolean
        Get
            Return m_bIsWindows98
        End Get
        Set(ByVal value As Boolean)
            m_bIsWindows98 = value
        End Set
    End Property

    Public Property ShowSectionalPrintOptions() As Boolean
        Get
            Return m_bShowSectionalPrintOptions
        End Get
        Set(ByVal value As Boolean)
            m_bShowSectionalPrintOptions = value
        End Set
    End Property

    Public Property DefaultSpecLocation() As String
        Get
            Return m_strDefaultSpecLocation
        End Get
        Set(ByVal value As String)
            m_strDefaultSpecLocation = value
        End Set
    End Property

    Public Property OfficePrintSettingsFile() As String
        Get
            Return m_strOfficePrintSettingsFile
        End Get
        Set(ByVal value As String)
            m_strOfficePrintSettingsFile = value
        End Set
    End Property





#Region " Legal File Name Validator "

    ''' <summary>
    ''' Tests by actually saving and deleting a small XML file named tmp.tmp in the folder, so an
    ''' existing file of that name there is overwritten and removed. Any failure, including an empty
    ''' or Nothing path, gives False.
    ''' </summary>
    Public Function IsFolderWriteable(ByVal folderPath As String) As Boolean
        Try
            Dim doc As Xml.XmlDocument = New Xml.XmlDocument()
            doc.LoadXml("<Temp/>")
            ' Adds the missing trailing backslash; an empty path makes Substring throw, which the
            ' Catch turns into False.
            If folderPath.Substring(folderPath.Length - 1) <> "\" Then
                folderPath &= "\"
            End If
            doc.Save(folderPath & "tmp.tmp")
            doc = Nothing
            IO.File.Delete(folderPath & "tmp.tmp")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ' Get(s) or sets the value which determines whether this application should create a last 
    ' known good version of the current specification file on selection of SAVE in this application's
    ' file menu...
    Public Property g_bCreateLastKnowGoodBackup() As Boolean

        Get
            Return m_bCreateLastKnownGoodBackup
        End Get

        Set(ByVal Value As Boolean)
            m_bCreateLastKnownGoodBackup = Value
        End Set

    End Property

    ' Get(s) or sets the value which determines whether this application uses the 
    ' Structural Guidance (true)

    Public Property g_bIsStructural() As Boolean

        Get
            Return m_bStructuralActivated
        End Get

        Set(ByVal Value As Boolean)
            ' Read by GetProductName, GetFormIcon and ReturnLibraryServiceLevel, so a change takes
            ' effect on their next call.
            m_bStructuralActivated = Value
        End Set

    End Property

    Public Property g_bIs2007GuidanceFormat() As Boolean

        Get
            Return m_bIs2007GuidanceFormat
        End Get

        Set(ByVal Value As Boolean)
            m_bIs2007GuidanceFormat = Value
        End Set

    End Property

    Public Property IsTechnicalAuthor() As Boolean
        Get
            Return m_bIsTechnicalAuthor
        End Get
        Set(ByVal Value As Boolean)
            m_bIsTechnicalAuthor = Value
        End Set
    End Property

    Private m_strAdminXmlFileLocation As String

    Public Property AdminXmlFileLocation() As String
        Get
            Return m_strAdminXmlFileLocation
        End Get
        Set(ByVal Value As String)
            m_strAdminXmlFileLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts the extension with or without its dot and in any case, e.g. "LSPEC" becomes ".LSPEC"
    ''' and names Landscape; under Option Compare Text the upper-cased value still matches the
    ''' lower-case literals. SpecX extensions and anything unknown give the current product's name.
    ''' </summary>
    Public Function GetProductNameThatOpensDocumentsWithExtension(ByVal strExtension As String) As String
        If Not strExtension.StartsWith(".") Then
            strExtension = "." & strExtension
        End If
        Select Case strExtension.ToUpper
            Case ".spec", ".stdspec", ".prlm", ".stdprlm", ".nbsspec"
                Return GetProductName(ProductType.QUAVOVEXBuilding)
            Case ".lspec", ".lstdspec", ".lprlm", ".lstdprlm", ".lnbsspec"
                Return GetProductName(ProductType.QUAVOVEXLandscape)
            Case ".esspec", ".esstdspec", ".esprlm", ".esstdprlm", ".esnbsspec"
                Return GetProductName(ProductType.QUAVOVEXEngServices)
            Case Else
                Return GetProductName()
        End Select
    End Function

#End Region

#Region " Is Spec File Name Valid functions"

    ''' <summary>
    ''' Returns True only when every character is a letter, digit, whitespace or listed punctuation,
    ''' or, with bAllowSymbols, an allowed character from 128 to 254. An empty string gives False
    ''' because the pattern needs at least one character. With bReplaceInvalidChracters the other
    ''' characters are removed from strString and the result is True.
    ''' </summary>
    Public Function TextIsValid( _
            ByRef strString As String, _
            Optional ByVal bAllowSymbols As Boolean = True, _
            Optional ByVal bReplaceInvalidChracters As Boolean = False _
            ) _
            As Boolean

        Dim boolFileNameValid As Boolean
        Dim strRegExPattern As String = ""

        If m_strPunctuation = "" Then
            m_strPunctuation = "\!\£\$\`\¬\#\%\&\'\(\)\*\+\,\-\.\/\:\;\<\=\>\?\@\[\/\]\^_\{\|\}\~\"""
        End If

        If bAllowSymbols Then
            If m_strSymbols = "" Then
                m_strSymbols = ""

                Dim arrSymbolsNotPermitted(5) As Integer
                arrSymbolsNotPermitted(0) = 129
                arrSymbolsNotPermitted(1) = 141
                arrSymbolsNotPermitted(2) = 143
                arrSymbolsNotPermitted(3) = 144
                arrSymbolsNotPermitted(4) = 157
                arrSymbolsNotPermitted(5) = 160


                For Index As Integer = 128 To 254

                    If Array.BinarySearch(arrSymbolsNotPermitted, _
                                    Index _
                                    ) < 0 Then

                        m_strSymbols &= Chr(Index)

                    End If

                Next
            End If
        End If

        'this needs to be split as a routine for Technical authors and a routine for non authors
        'the default can depend on which product key user has...

        If bAllowSymbols Then
            strRegExPattern = "^[A-Za-z0-9\s" & m_strPunctuation & m_strSymbols & "]+$"
        Else
            strRegExPattern = "^[A-Za-z0-9\s" & m_strPunctuation & "]+$"
        End If

        'Return the results and scan the string for newlines and or carriage returns
        boolFileNameValid = System.Text.RegularExpressions.Regex.IsMatch( _
            strString, _
            strRegExPattern, _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase _
            )


        If boolFileNameValid OrElse bReplaceInvalidChracters Then

            ' Replacement removes every character outside the allowed set, and the result is then
            ' True whatever was removed.
            If bReplaceInvalidChracters Then
                'Caller wants to replace invalid characters and update the TEXT string with the replaced string
                strString = System.Text.RegularExpressions.Regex.Replace( _
                                                            strString, _
                                                            strRegExPattern.Replace("^[A-Z", "[^A-Z").Replace("]+$", "]"), _
                                                            "", _
                                                            System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase _
                )

                boolFileNameValid = True
            Else
                'test for carridge returns and new lines...
                Dim strTmp As String = strString.Replace(vbCrLf, "")
                If strTmp.Contains(vbCr) Then boolFileNameValid = False
                If strTmp.Contains(vbLf) Then boolFileNameValid = False
                If strTmp.Contains(Chr(1)) Then boolFileNameValid = False

            End If

        End If

        Return boolFileNameValid

    End Function

#End Region

    ''' <summary>
    ''' Turns a guidance clause identifier into a help path: preliminary identifiers go under a
    ''' Prlms folder for the current service level, and others are split at underscores into source,
    ''' product, section and optional service folders. Anything that does not fit is returned
    ''' unchanged.
    ''' </summary>
    Public Function ReturnNewGuidancePath(ByVal value As String, _
                       Optional ByVal groupKey As String = "") As String
        'Description:
        'Returns the new file path for guidance and QUAVOVEX Guidance to CHM

        Dim strOriginal As String = value

        Try

            Dim strProduct As String
            Dim strSection As String
            Dim strClause As String

            Dim strSource As String
            Dim strService As String

            Dim strDir As String

            Dim strPath As String = ""


            'check for preliminaries path...
            'could be in = nbslibraries\Bd_xxx\Prlms\Clauses\MarketerSectionClause
            'see if the path contains a_

            If value.Length < 5 Then
                ' Identifiers under five characters come back unchanged.
                Return value
            End If

            ' Preliminary clauses go under Prlms, the level folder and Clauses; e.g. at Building
            ' Full, "A_10_120" with no group gives "Prlms/Bd_Full/Clauses/A_10_120". With
            ' Unspecified or Specman the level is empty, giving "Prlms//Clauses/".
            If value.ToLower.StartsWith("a_") Then 'its a preliminary...

                strDir = ""
                Select Case m_enServiceLevel
                    Case ProductServiceLevel.QUAVOVEXLandscape 'landscape - there is no landscape directory for edi (non a_ pages)
                        strDir = "LS"
                    Case ProductServiceLevel.NBSESFull, ProductServiceLevel.NBSESAbridged
                        strDir = "ES"
                    Case ProductServiceLevel.QUAVOVEXBuildingFull
                        strDir = "Bd_Full"
                    Case ProductServiceLevel.QUAVOVEXBuildingAbridged
                        strDir = "Bd_Abr"
                    Case ProductServiceLevel.QUAVOVEXBuildingMinorWorks
                        strDir = "Bd_MW"
                    Case ProductServiceLevel.QUAVOVEXBuildingSA
                        strDir = "Bd_MW"
                End Select

                strOriginal = AdjustForPrelimsSectionGuidance(strOriginal, groupKey)

                strPath = "Prlms/" & strDir & "/Clauses/" & strOriginal
                Return strPath

            End If


            'Gets the ESA and Clause No only
            Dim arrSplit As String() = Split(value, "_", -1, CompareMethod.Text)
            Dim intCount As Integer = arrSplit.Length


            ' Any other count comes back unchanged, including identifiers with no underscore at
            ' all.
            If intCount <> 2 And intCount <> 3 Then
                'We need to send it back as it was before because if clause nos are of the order A_120_A0
                'then at this stages it will only return 120_A0
                Return value
            End If

            strProduct = ""
            strSection = ""
            strSource = ""
            strService = ""
            strClause = ""

            ' The first character is the product letter and the next two the section; the rest of
            ' the first part from index 3 is the source letter. A first part shorter than three
            ' characters makes Substring throw and the Catch returns the identifier unchanged,
            ' while exactly three characters give an empty source.
            strProduct = value.Substring(0, 1)
            strSection = value.Substring(1, 2)
            strSource = arrSplit(0).Substring(3)
            strSource = ReturnLibraryKey(strSource)
            strService = arrSplit(1)

            ' Example: "J10m_120" gives source MW and "MW/J/10/J10m_120"; with three parts the
            ' middle one is added, so "J10s_A_120" gives "SV/J/10/A/J10s_A_120" outside
            ' Engineering Services.
            strPath = strSource & "/" & strProduct & "/" & strSection

            If intCount = 2 Then
                strPath &= "/" & strOriginal
            Else
                strPath &= "/" & strService & "/" & strOriginal
            End If

            Return strPath


        Catch ex As Exception
            ' Any unexpected failure returns the input, so callers always get a string back.
            Return strOriginal
        End Try

    End Function

    ''' <summary>
    ''' Changes only sub-clause identifiers that split into exactly two parts at "__", and only when
    ''' a group key longer than one character is given: the group loses its last character and is
    ''' joined to the part before "__", e.g. "A_010__B" with group "G1S" gives "G1_A_010".
    ''' Everything else comes back unchanged.
    ''' </summary>
    Private Function AdjustForPrelimsSectionGuidance(ByVal value As String, ByVal group As String) As String

        'only called if the value startswith A_

        If group <> "" Then

            Dim strClauseSplit() As String
            strClauseSplit = Split(value, "__", -1, CompareMethod.Text)

            'its a sub clause...
            If strClauseSplit.Length = 2 AndAlso group.Length <> 1 Then
                'take off the last letter - section key
                group = group.Substring(0, group.Length - 1)
                'we have detached clause number and sub clause letter... ie 010__B
                Dim strTrueClause As String = strClauseSplit(0)
                'the returned path will then be group key (without section key) + _ + 010 (without clause sub letter)
                Return group & "_" & strTrueClause

            End If

        End If

        Return value

    End Function


    ''' <summary>
    ''' Case-insensitive mapping of a one-letter source code; "s" gives ESS under Engineering
    ''' Services and SV otherwise, and unknown values, including longer strings, come back as given.
    ''' </summary>
    Public Function ReturnLibraryKey(ByVal value As String) As String
        'Description:
        'Returns the NBSB 3 letter source key

        Select Case value.ToLower
            Case "m"
                Return "MW"
            Case "i"
                Return "IV"
            Case "s"
                If m_enProductType = ProductType.QUAVOVEXEngServices Then
                    Return "ESS"
                End If
                Return "SV"
            Case "c"
                Return "ESC"
            Case "d"
                Return "ESD"
            Case Else
                Return value
        End Select
    End Function

    ''' <summary>
    ''' Any exception, such as an illegal path or a file name under three characters, gives False.
    ''' </summary>
    Public Function IsSourceQUAVOVEX(ByVal strSourceFileName As String) As Boolean
        Try
            Dim objFile As New System.IO.FileInfo(strSourceFileName)
            If objFile.Name.Substring(0, 3).ToLower = "quavovex" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The first candidate removes each run of non-digits that ends in a letter, e.g. "120_A"
    ''' becomes "120"; if that key exists, later candidates strip every non-digit and append a, b, c
    ''' and so on, so "120_A" next tries "120a", then "120b". The loop ends only when a free key is
    ''' found.
    ''' </summary>
    Public Function SuggestUniqueKey(ByVal sl As SortedList, ByVal key As String) As String
        'Description:
        'Removes any clause difference information for non-numeric character representations
        'If after doing this, the key still exists, then it adds an incremental number until
        'a unique key is found.

        Dim cLetter As Integer = 97
        Dim strKey As String = System.Text.RegularExpressions.Regex.Replace(key, "[^0-9]+[A-Z]", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
        Do
            If sl.ContainsKey(strKey) = False Then
                Return strKey
            End If
            strKey = System.Text.RegularExpressions.Regex.Replace(key, "[^0-9]+", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline) & Chr(cLetter)
            cLetter = cLetter + 1
        Loop
    End Function

    ''' <summary>
    ''' Reads a string from HKEY_CURRENT_USER; a missing key or value gives False, and under Option
    ''' Compare Text "on" or "ON" also count as on.
    ''' </summary>
    Public Function IsNextGenQUAVOVEXActive() As Boolean
        Dim strnextgen As String = ""
        ReadRegistry(Registry.CurrentUser, "Software\QUAVABEX Ltd.\QUAVOVEX Building\QUAVOVEX", "NextGen", strnextgen)
        If strnextgen = "On" Then
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Opens the key for writing, creating it when absent, and swallows every failure, so callers
    ''' cannot tell whether the value was written.
    ''' </summary>
    Public Sub WriteRegistry(ByVal ParentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByVal Value As Object)

        'Description:
        'Input a value into the Registry.

        Try
            Dim nKey As RegistryKey = ParentKey.OpenSubKey(SubKey, True)
            If nKey Is Nothing Then nKey = ParentKey.CreateSubKey(SubKey)
            nKey.SetValue(ValueName, Value)
            nKey.Close()
        Catch ex As Exception
            'users without administrator rights cannot change HKEY_LOCAL_MACHINE
        End Try

    End Sub

    ''' <summary>
    ''' Object overload: a missing key leaves Value as it was, while a missing value inside an
    ''' existing key sets Value to Nothing.
    ''' </summary>
    Public Sub ReadRegistry(ByVal ParentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByRef Value As Object)
        'Description:
        'Reads a value from the Registry

        Dim nKey As RegistryKey

        Try
            nKey = ParentKey.OpenSubKey(SubKey, False)
            If nKey Is Nothing Then Throw New Exception("The registry key doesn't exist")
            Value = nKey.GetValue(ValueName)
            nKey.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' String overload, chosen for String arguments: same rules, with a numeric registry value
    ''' converted to its text by CType; a value that cannot be converted leaves Value unchanged.
    ''' </summary>
    Public Sub ReadRegistry(ByVal parentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByRef Value As String)

        'Description:
        'Reads a value from the Registry

        Dim nKey As RegistryKey

        Try
            nKey = parentKey.OpenSubKey(SubKey, False)
            If nKey Is Nothing Then
                Throw New Exception("The registry key doesn't exist")
            Else
                Value = CType(nKey.GetValue(ValueName), String)
                nKey.Close()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Integer overload: gives -1 when the key or value is missing. DirectCast needs the stored
    ''' value to be a DWORD; a string or QWORD value throws InvalidCastException to the caller, as
    ''' this overload has no Try.
    ''' </summary>
    Public Sub ReadRegistry(ByVal parentKey As RegistryKey, ByVal subKey As String, ByVal valueName As String, ByRef value As Integer)
        Dim objValue As Object = Nothing
        ReadRegistry(parentKey, _
                subKey, _
                valueName, _
                objValue _
                )
        If Not objValue Is Nothing Then
            value = DirectCast(objValue, Integer)
        Else
            value = -1
        End If
    End Sub


    ''' <summary>
    ''' Evaluated once when the module is first used; afterwards it changes only through the setter,
    ''' not when the network comes or goes.
    ''' </summary>
    Private m_bIsNetworkAvailable As Boolean = My.Computer.Network.IsAvailable

    Public Property IsNetworkAvailable() As Boolean
        Get
            Return m_bIsNetworkAvailable
        End Get
        Set(ByVal value As Boolean)
            m_bIsNetworkAvailable = value
        End Set
    End Property

    ''' <summary>
    ''' True only when the cached flag reports a network and the whole response body of strUrl
    ''' downloads without error through the system proxy with the current user's credentials; a
    ''' malformed address, an HTTP error or a timeout all give False.
    ''' </summary>
    Public Function CanConnectToUrl(ByVal strUrl As String) As Boolean

        Try

            If IsNetworkAvailable = True Then

                Dim uri As New Uri(strUrl)

                Dim objWebClient As New System.Net.WebClient()

                objWebClient.Proxy = WebRequest.DefaultWebProxy
                objWebClient.Proxy.Credentials = CredentialCache.DefaultCredentials

                Dim strReply As String = objWebClient.DownloadString(uri)

                Return True

            End If

        Catch ex As Exception
        End Try
        Return False

    End Function

    Public Enum QUAVOVEXFileType
        Unspecified = 0
        Spec = 1
        SpecOfficeStandard = 2
        SpecLibrary = 3
        Prelim = 4
        PrelimOfficeStandard = 5
        PrelimLibrary = 6
        ' Names 011 uses for the same types.
        SpecificationFile = Spec
        OfficeStandard = SpecOfficeStandard
        PreliminariesFile = Prelim
        PreliminariesOfficeStandard = PrelimOfficeStandard
    End Enum

    ''' <summary>
    ''' Classifies by the current product's extensions, comparing without case under Option Compare
    ''' Text; Landscape also recognises the Building extensions. Names with no dot, or with a dot
    ''' only in a folder name such as "C:\v1.2\file", whose extension comes out as ".2\file", give
    ''' Unspecified.
    ''' </summary>
    Public Function GetFileType(ByVal filename As String) As QUAVOVEXFileType


        Dim intDotPos As Integer = InStrRev(filename, ".")
        If intDotPos <> 0 Then
            ' InStrRev is 1-based, so this keeps the dot: "plan.lspec" has its dot at 5 of 10
            ' characters and yields the last 6, ".lspec".
            Dim strExt As String = Right(filename, Len(filename) - intDotPos + 1)

            Select Case strExt
                Case modPublicValues.GetFileExtSpec
                    Return QUAVOVEXFileType.Spec
                Case modPublicValues.GetFileExtOffStnds
                    Return QUAVOVEXFileType.SpecOfficeStandard
                Case modPublicValues.GetFileExtLib
                    Return QUAVOVEXFileType.SpecLibrary
                Case modPublicValues.GetFileExtPrelim
                    Return QUAVOVEXFileType.Prelim
                Case modPublicValues.GetFileExtPrelimOffStnds
                    Return QUAVOVEXFileType.PrelimOfficeStandard
                Case modPublicValues.GetFileExtPrelimLib
                    Return QUAVOVEXFileType.PrelimLibrary
                Case Else
                    If ApplicationType = ProductType.QUAVOVEXLandscape Then 'need to test names for landscape as it is not converted and dos not like .lx extensions...
                        Select Case strExt
                            Case ".spec"
                                Return QUAVOVEXFileType.Spec
                            Case ".stdspec"
                                Return QUAVOVEXFileType.SpecOfficeStandard
                            Case ".nbsspec"
                                Return QUAVOVEXFileType.SpecLibrary
                            Case ".prlm"
                                Return QUAVOVEXFileType.Prelim
                            Case ".stdprlm"
                                Return QUAVOVEXFileType.PrelimOfficeStandard
                            Case ".nbsprlm"
                                Return QUAVOVEXFileType.PrelimLibrary
                            Case Else
                                Return QUAVOVEXFileType.Unspecified
                        End Select
                    End If

            End Select
        End If

        Return QUAVOVEXFileType.Unspecified

    End Function

    ''' <summary>
    ''' Rejects titles made only of whitespace and titles containing any protected character, e.g.
    ''' "A/B"; an empty string passes both tests and is reported valid.
    ''' </summary>
    Public Function IsDocumentTitleValid(ByVal strDocumentTitle As String) As Boolean

        If System.Text.RegularExpressions.Regex.IsMatch(strDocumentTitle, "^\s+$") Then Return False
        Dim arrIllegalChar() As Char = PROTECTED_FILE_NAME_CHARACTERS.ToCharArray
        Dim strRegex As String = ""
        ' Joins the characters with "|" into one alternation; Regex.Escape makes characters such
        ' as *, ?, | and \ match literally instead of acting as pattern syntax.
        For i As Integer = 0 To arrIllegalChar.Length - 1
            Dim c As Char = arrIllegalChar(i)
            strRegex &= System.Text.RegularExpressions.Regex.Escape(c)
            If i <> arrIllegalChar.Length - 1 Then
                strRegex &= "|"
            End If
        Next
        If System.Text.RegularExpressions.Regex.IsMatch(strDocumentTitle, strRegex) = False Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Const REG_KEY_PRODUCTION_GUIDANCE_PATH As String = "Software\QUAVABEX Ltd.\{0}\QUAVOVEX\"
    Private Const REG_NAME_PRODUCTION_GUIDANCE_PATH As String = "GuidancePath"

    ''' <summary>
    ''' Empty unless IsProduction is set; then the registry value under this product's key, if
    ''' present, comes back with a trailing backslash, e.g. "G:\Guide" becomes "G:\Guide\".
    ''' </summary>
    Public Function GetProductionGuidancePath() As String
        'sets up the registry to read alternative installations of guidance from network locations...
        Dim strKey As String = ""
        Dim strGuidancePath As String = ""
        Dim strReturnPath As String = ""

        If IsProduction Then 'Is Production is set to true only when licence is given to customer - 
            'Only need this variable if the TechAuth is on home computer and not local network
            strKey = String.Format(REG_KEY_PRODUCTION_GUIDANCE_PATH, ProductRegistryName)
            ReadRegistry(Registry.CurrentUser, strKey, REG_NAME_PRODUCTION_GUIDANCE_PATH, strGuidancePath)
            If Not String.IsNullOrEmpty(strGuidancePath) Then
                strReturnPath = strGuidancePath
                If strReturnPath.EndsWith("\") = False Then
                    strReturnPath &= "\"
                End If
            End If
        End If

        Return strReturnPath

    End Function

    Private Const REG_KEY_QUAVOVEX_PERSPECTIVE_INSTALL As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEXPerspective\Install"
    Private Const REG_NAME_QUAVOVEX_PERSPECTIVE_INSTALL_LOCATION As String = "InstallLocation"

    Public ReadOnly Property QUAVOVEXPerspectiveInstallLocation() As String
        Get
            Dim strLocation As String = String.Empty

            Return strLocation
        End Get
    End Property


    ''' <summary>
    ''' SpecX library extension, with the same defaulting and empty-string rules as GetFileExtSpec.
    ''' </summary>
    Public ReadOnly Property GetFileExtSpecX( _
            Optional ByVal enPType As ProductType = ProductType.NotDefined _
            ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".nbsspecx"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lnbsspecx"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esnbsspecx"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' SpecX property-values extension, with the same defaulting and empty-string rules as
    ''' GetFileExtSpec.
    ''' </summary>
    Public ReadOnly Property GetPropValsExtSpecX( _
            Optional ByVal enPType As ProductType = ProductType.NotDefined _
            ) As String
        Get
            If enPType = ProductType.NotDefined Then enPType = m_enProductType
            Select Case enPType
                Case ProductType.QUAVOVEXBuilding, ProductType.QUAVOVEXBuildingSouthAfrica
                    Return ".nbslibx"
                Case ProductType.QUAVOVEXLandscape
                    Return ".lnbslibx"
                Case ProductType.QUAVOVEXEngServices
                    Return ".esnbslibx"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Shows the app-starting cursor around the launch, opening the product's web page through the
    ''' shell when no install location is known and the installed program otherwise;
    ''' LaunchExternalApp reports any failure in its own message box.
    ''' </summary>
    Public Sub LaunchQUAVOVEXPerspective()
        If String.IsNullOrEmpty(QUAVOVEXPerspectiveInstallLocation) Then
            'launch via browser because the QUAVOVEX Perspective install files could not be found on the machine...
            Cursor.Current = Cursors.AppStarting
            Dim ex As Exception = Nothing
            LaunchExternalApp("http://www.vendor.example/perspective", True, ex)
            Cursor.Current = Cursors.Default
        Else
            'launch QUAVOVEX Perspective app...
            Cursor.Current = Cursors.AppStarting
            Dim ex As Exception = Nothing
            LaunchExternalApp(QUAVOVEXPerspectiveInstallLocation, True, ex)
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private m_strPathToCachedCHMFiles As String
    Private m_boolCHMFilesAreFromNetwork As Boolean

    ''' <summary>
    ''' Nothing and an empty string both count as not cached, since VB's = treats them as equal.
    ''' </summary>
    Public ReadOnly Property AreLibsCached As Boolean
        Get
            If m_strPathToCachedCHMFiles = "" Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Property LibsInstalledToNetwork As Boolean
        Get
            Return m_boolCHMFilesAreFromNetwork
        End Get
        Set(value As Boolean)
            m_boolCHMFilesAreFromNetwork = value
        End Set
    End Property

    ''' <summary>
    ''' Storing any non-empty path here makes AreLibsCached return True.
    ''' </summary>
    Public Property LibCachePath As String
        Get
            Return m_strPathToCachedCHMFiles
        End Get
        Set(value As String)
            m_strPathToCachedCHMFiles = value

        End Set
    End Property

End Module
