Imports System.Xml
Imports Microsoft.Win32
Imports LicenceManager_dotnet

''' <summary>
''' Licence checks for the installed specification products. Each product is found through its
''' registry install path and a Licences\licenceSettings.config file beside it, then its licence
''' component is asked. Every failure reports False rather than throwing.
''' </summary>
Public Class QUAVOVEXLicensingWrapper

#Region "Constants"

    Private Const EXT_SPEC As String = ".spec"
    Private Const EXT_OS_SPEC As String = ".stdspec"
    Private Const EXT_ES_SPEC As String = ".esspec"
    Private Const EXT_ES_OS_SPEC As String = ".esstdspec"
    Private Const EXT_L_SPEC As String = ".lspec"
    Private Const EXT_L_OS_SPEC As String = ".lstdspec"
    Private Const EXT_SCHED_SDL As String = ".sdl"
    Private Const EXT_SCHED_PLM As String = ".plm"
    Private Const EXT_PRLM As String = ".prlm"
    Private Const EXT_OS_PRLM As String = ".stdprlm"
    Private Const EXT_ES_PRLM As String = ".esprlm"
    Private Const EXT_ES_OS_PRLM As String = ".esstdprlm"
    Private Const EXT_L_PRLM As String = ".lprlm"
    Private Const EXT_L_OS_PRLM As String = ".lstdprlm"

#End Region

    Public Enum enQUAVOVEXProducts
        Building
        Landscape
        ES
        Scheduler
        BuildingSA
        CA
        Perspective
    End Enum

#Region "Public Functions"

    ''' <summary>
    ''' True when the product owning strFilename has a current licence. For Building files, an agent
    ''' (BuildingSA) licence also counts. An exception falls through the empty Catch and the
    ''' function returns False, the default for Boolean.
    ''' </summary>
    Public Shared Function CheckForLicenceForSpecificFile(ByVal strFilename As String, ByVal objSpecDataWorkspace As SpecData2.QuavovexPerspective, Optional ByVal b_Expanded As Boolean = False) As Boolean
        Dim strInstallLocation As String
        Dim blnReturn As Boolean
        ' An extension not listed below leaves enProd at its default, the first member Building,
        ' so unknown files are checked against the Building licence.
        Dim enProd As enQUAVOVEXProducts

        Try
            Dim infoFile As New System.IO.FileInfo(strFilename)

            'determine whether we need to check spec, sched, CA or Perspective
            Select Case infoFile.Extension
                Case EXT_SPEC, EXT_OS_SPEC, EXT_PRLM, EXT_OS_PRLM
                    enProd = QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.Building
                Case EXT_ES_SPEC, EXT_ES_OS_SPEC, EXT_ES_PRLM, EXT_ES_OS_PRLM
                    enProd = QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.ES
                Case EXT_L_SPEC, EXT_L_OS_SPEC, EXT_L_PRLM, EXT_L_OS_PRLM
                    enProd = QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.Landscape
                Case EXT_SCHED_PLM, EXT_SCHED_SDL
                    enProd = QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.Scheduler
            End Select

            blnReturn = False

            strInstallLocation = getInstallLocation(enProd)

            If strInstallLocation <> "" Then
                ' Some install values hold the executable path rather than its folder. Trim to the
                ' folder so the settings file is looked for next to the executable.
                If strInstallLocation.EndsWith(".exe") Then strInstallLocation = My.Computer.FileSystem.GetParentPath(strInstallLocation)
                'check for presence of key file Licences\licenceSettings.config
                Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))

                If infoKeyFile.Exists Then
                    ' Spec-type products are checked through the SpecData object model. Scheduler
                    ' goes through the licence manager instead.
                    If enProd <> enQUAVOVEXProducts.Scheduler Then
                        'spec/agent/xfr license check requires the object model 
                        blnReturn = CBool(CheckSpecLicence(enProd, objSpecDataWorkspace, strFilename))
                    ElseIf enProd = enQUAVOVEXProducts.Scheduler Then
                        'no license file checking in sched ATM
                        blnReturn = CheckSchedTypeLicence(enProd)
                    End If

                    If blnReturn = True Then
                        Return True
                    End If
                End If
            End If

            ' The agent fallback applies only to Building files. ES and Landscape files have no
            ' second product to try.
            If blnReturn = False Then
                If enProd = QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.Building Then
                    'if it gets here then there was no licence for standard.  But they may have a licence for SA. 
                    'If the file is an SA file check for (e)SA licence
                    strInstallLocation = getInstallLocation(enQUAVOVEXProducts.BuildingSA)

                    If strInstallLocation <> "" Then
                        If strInstallLocation.EndsWith(".exe") Then strInstallLocation = My.Computer.FileSystem.GetParentPath(strInstallLocation)

                        'check for presence of key file Licences\licenceSettings.config
                        Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
                        If infoKeyFile.Exists Then
                            ' The caller's workspace and file are passed on, so the agent check
                            ' opens the same file in the same workspace.
                            blnReturn = CBool(CheckSpecLicence(QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.BuildingSA, objSpecDataWorkspace, strFilename))

                            If blnReturn = True Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If

            Return blnReturn

        Catch e As Exception
        End Try
    End Function

    ''' <summary>
    ''' True if any installed product has a current licence, tried in the order below, stopping at
    ''' the first success. b_Expanded also accepts CA and Perspective, which only allow viewing.
    ''' </summary>
    Public Shared Function CheckForLicence(Optional ByVal b_Expanded As Boolean = False) As Boolean
        Dim strInstallLocation As String

        'NB installer always gives access to spec, prlm and sljc if specified.  However, can't use earlier version of license check
        'as that relies on access to key file (Licence\licenceSettings.config) and current installer places this on path that only some QUAVOVEX
        'users with SpecData for registy etc will have access to.

        'License check order : 
        '  Spec
        '  Scheduler
        '  Landscape
        '  ES
        '  Agent spec
        '  CA (if needed)
        '  Perspective (if needed)

        'this check doesn't check to see whether spec/sched docs are checked in SpecData or PlanData, only license
        'If more products add to the list of things to check.

        strInstallLocation = getInstallLocation(enQUAVOVEXProducts.Building)
        'is standard spec present ?
        If strInstallLocation <> "" Then
            ' Here the parent is taken unconditionally, so the settings file is sought in the
            ' folder above the stored value.
            strInstallLocation = My.Computer.FileSystem.GetParentPath(strInstallLocation)

            'check for presence of key file Licences\licenceSettings.config
            Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
            If infoKeyFile.Exists Then
                'Standard spec installed. Is there a current lic for it ?
                If CBool(CheckSpecLicence(QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.Building)) Then
                    Return True
                End If
            End If
        End If

        strInstallLocation = getInstallLocation(enQUAVOVEXProducts.Scheduler)
        'is Sched present ?
        If strInstallLocation <> "" Then
            ' The Scheduler install path is used as stored, with no parent step.
            Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
            If infoKeyFile.Exists Then
                If CheckSchedTypeLicence(enQUAVOVEXProducts.Scheduler) Then
                    Return True
                End If
            End If
        End If

        strInstallLocation = getInstallLocation(enQUAVOVEXProducts.Landscape)
        'is Landscape spec present ?
        If strInstallLocation <> "" Then
            strInstallLocation = My.Computer.FileSystem.GetParentPath(strInstallLocation)

            'check for presence of key file Licences\licenceSettings.config
            Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
            If infoKeyFile.Exists Then
                'Landscape spec installed. Is there a current lic for it ?
                If CBool(CheckSpecLicence(QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.Landscape)) Then
                    Return True
                End If
            End If
        End If

        strInstallLocation = getInstallLocation(enQUAVOVEXProducts.ES)
        'Does this machine have ES installed? AND 
        'Does this machine have a valid spec lic ? Perhaps they're only using xfr doc version or SLBS or ?. In those cases, is there a CA license.
        If strInstallLocation <> "" Then
            strInstallLocation = My.Computer.FileSystem.GetParentPath(strInstallLocation)

            'check for presence of key file Licences\licenceSettings.config
            Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
            If infoKeyFile.Exists Then
                'ES spec installed. Is there a current lic for it ?
                If CBool(CheckSpecLicence(QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.ES)) Then
                    Return True
                End If
            End If
        End If

        'check Standard Agent spec
        strInstallLocation = getInstallLocation(enQUAVOVEXProducts.BuildingSA)
        If strInstallLocation <> "" Then
            strInstallLocation = My.Computer.FileSystem.GetParentPath(strInstallLocation)

            'check for presence of key file Licences\licenceSettings.config
            Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
            If infoKeyFile.Exists Then
                'Agent spec installed. Is there a current lic for it ?
                If CBool(CheckSpecLicence(QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.BuildingSA)) Then
                    Return True
                End If
            End If
        End If

        'has it got to here ? If yes then they don't have a licence to specify, do they have a licence to view specs ie Perspective ?
        If b_Expanded = True Then
            'CA ?
            strInstallLocation = getInstallLocation(enQUAVOVEXProducts.CA)
            If strInstallLocation <> "" Then
                ' The CA install value is a base folder. The product's own subfolder holds the
                ' Licences folder.
                strInstallLocation = My.Computer.FileSystem.CombinePath(strInstallLocation, "QUAVOVEX Contract Administrator")

                Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
                If infoKeyFile.Exists Then
                    ' CheckSchedTypeLicence returns True for CA without asking any licence
                    ' component. Whether the settings file exists is what decides here.
                    If CheckSchedTypeLicence(QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.CA) Then
                        Return True
                    End If
                End If
            End If

            'no then check Perspective
            strInstallLocation = getInstallLocation(enQUAVOVEXProducts.Perspective)
            If strInstallLocation <> "" Then
                strInstallLocation = My.Computer.FileSystem.GetParentPath(strInstallLocation)

                Dim infoKeyFile As New System.IO.FileInfo(My.Computer.FileSystem.CombinePath(strInstallLocation, "Licences\licenceSettings.config"))
                If infoKeyFile.Exists Then
                    ' As with CA, Perspective is accepted once its settings file exists.
                    If CheckSchedTypeLicence(QUAVOVEXLicensingWrapper.enQUAVOVEXProducts.Perspective) Then
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function


#End Region

#Region "Private Functions"


#Region "Getting Install Locations"

    ''' <summary>
    ''' Returns the install value for a product, or "" when the product has no entry, neither key
    ''' exists, or reading fails. A missing value comes back from CStr as Nothing. VB string
    ''' comparison treats that like "", so the callers' &lt;&gt; "" tests skip it too.
    ''' </summary>
    Private Shared Function getInstallLocation(ByVal prodToCheck As enQUAVOVEXProducts) As String
        Dim strLocation = ""
        Dim strLocationWOW64 as string = ""
        Dim strSubkey As String = ""
        Dim strInstallLoc As String
        Dim regKey As RegistryKey

        Try
            Select Case prodToCheck
                Case enQUAVOVEXProducts.Building
                    strLocation = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Install"
                    strLocationWOW64 = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Install"
                    strSubkey = "InstallLocation"
                Case enQUAVOVEXProducts.Landscape
                    strLocation = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Install"
                    strLocationWOW64 = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Install"
                    strSubkey = "InstallLocation"
                Case enQUAVOVEXProducts.ES
                    strLocation = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Install"
                    strLocationWOW64 = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Install"
                    strSubkey = "InstallLocation"
                Case enQUAVOVEXProducts.Scheduler
                    strLocation = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEXScheduler\Installation"
                    strLocationWOW64 = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEXScheduler\Installation"
                    strSubkey = "InstallPath"
                Case enQUAVOVEXProducts.BuildingSA
                    strLocation = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building SA\Install"
                    strLocationWOW64 = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building SA\Install"
                    strSubkey = "InstallLocation"
                Case enQUAVOVEXProducts.Perspective
                    strLocation = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEXPerspective\Install"
                    strLocationWOW64 = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEXPerspective\Install"
                    strSubkey = "InstallLocation"
                Case enQUAVOVEXProducts.CA
                    strLocation = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Contract Administrator\Install"
                    strLocationWOW64 = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Contract Administrator\Install"
                    strSubkey = "InstallLocation"
                Case Else
                    Return ""
            End Select

            ' The native path is tried first. The explicit Wow6432Node path lets a 64-bit process
            ' find a 32-bit install, which it would otherwise miss.
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strLocation)
            If regKey Is Nothing Then
                regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strLocationWOW64)
            End If
            If regKey IsNot Nothing Then
                strInstallLoc = CStr(regKey.GetValue(strSubkey))
                Return strInstallLoc
            End If

            Return ""

        Catch e As Exception
            Return ""
        End Try
    End Function

#End Region
    'takes a standard spec close, communications or agent object and checks that an appropriate license is present and current
    Private Shared Function CheckSpecLicence(ByVal prod As enQUAVOVEXProducts, Optional ByVal objSpecDataWorkspace As SpecData2.QuavovexPerspective = Nothing, Optional ByVal strFileName As String = "") ' as running version of quavovex spec etc
        Try
            Dim intHasPerpsectiveLic As Boolean = False
            'ok, check an QUAVOVEX class exists, and get first object key
            'open spec to set product on it
            Dim theQUAVOVEXPerspective As SpecData2.QuavovexPerspective
            Dim xmlResponse As String = ""
            Dim bNewQUAVOVEXPerspective As Boolean

            If (objSpecDataWorkspace Is Nothing) Then
                theQUAVOVEXPerspective = New SpecData2.QuavovexPerspectiveClass
                bNewQUAVOVEXPerspective = True        'keep track so it can be closed
            Else
                theQUAVOVEXPerspective = objSpecDataWorkspace
                bNewQUAVOVEXPerspective = False
            End If

            Dim strDescendentSubKey As String = ""
            Dim strWow64DescendentSubKey As String = ""

            Select Case prod
                Case enQUAVOVEXProducts.Building
                    ' The product id is set on the instance before the security file and licence
                    ' summary are read.
                    theQUAVOVEXPerspective.ProductId = SpecData2.smProductID.smpStandardSpec
                    strDescendentSubKey = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Paths"
                    strWow64DescendentSubKey = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Paths"
                Case enQUAVOVEXProducts.ES
                    theQUAVOVEXPerspective.ProductId = SpecData2.smProductID.smpESSpec
                    strDescendentSubKey = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Paths"
                    strWow64DescendentSubKey = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Paths"
                Case enQUAVOVEXProducts.Landscape
                    theQUAVOVEXPerspective.ProductId = SpecData2.smProductID.smpLandscapeSpec
                    strDescendentSubKey = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Paths"
                    strWow64DescendentSubKey = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Paths"
                Case enQUAVOVEXProducts.BuildingSA
                    theQUAVOVEXPerspective.ProductId = SpecData2.smProductID.smpStandardAgent
                    strDescendentSubKey = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building SA\Paths"
                    strWow64DescendentSubKey = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building SA\Paths"
                Case Else
                    Return False
            End Select

            Dim myKey As RegistryKey

            Dim strMySubKeyValue As String = ""

            myKey = Registry.LocalMachine.OpenSubKey(strDescendentSubKey, False)
            If myKey Is Nothing Then
                myKey = Registry.LocalMachine.OpenSubKey(strWow64DescendentSubKey, False)
                If myKey Is Nothing Then
                    ' Caught below, so a missing Paths key just yields False.
                    Throw New Exception("The registry key: " + strDescendentSubKey + " doesn't exist: " + vbCrLf + vbCrLf + "Unable to load security file")
                End If
            End If

            strMySubKeyValue = CStr(myKey.GetValue("Security File"))
            theQUAVOVEXPerspective.SecurityFile = strMySubKeyValue
            If strFileName <> "" Then
                ' Only done when a file is given. CheckForLicence calls without one, and the
                ' summary then comes from the product and security file alone.
                theQUAVOVEXPerspective.OpenSpecification(strFileName, "<SPECIFICATION_PASSWORD>")
            End If

            ' The summary is read before Close, since the instance created here is unusable
            ' afterwards.
            xmlResponse = theQUAVOVEXPerspective.LicenseSummaryXml
            If bNewQUAVOVEXPerspective = True Then
                theQUAVOVEXPerspective.Close()
            End If

            If String.IsNullOrEmpty(xmlResponse) = False Then
                Dim objDoc As New XmlDocument
                objDoc.LoadXml(xmlResponse)

                ' CDate throws on an empty or missing attribute, which the Catch turns into False.
                ' Comparing to Nothing tests for Date.MinValue.
                Dim datExpiryDate As Date = CDate(objDoc.DocumentElement.GetAttribute("ExpiryDate"))
                If datExpiryDate = Nothing Then
                    Return False
                End If

                ' Compare returns -1, 0 or 1. Anything up to and including the expiry moment
                ' counts as current. An expiry of 17:00 checked at 16:59 gives -1, which is
                ' current; checked at 17:01 it gives 1, which is expired.
                Dim intIsExpired As Integer = Date.Compare(Date.Now, datExpiryDate)
                ' A GracePeriod of 1 passes even after expiry. A missing attribute makes CInt("")
                ' throw, giving False.
                Dim intIsFree As Integer = CInt(objDoc.DocumentElement.GetAttribute("GracePeriod"))

                If intIsExpired <= 0 Or intIsFree = 1 Then
                    intHasPerpsectiveLic = True
                Else
                    intHasPerpsectiveLic = False
                End If
            Else
                intHasPerpsectiveLic = False
            End If

            Return intHasPerpsectiveLic

        Catch e As Exception
            Return False
        End Try
    End Function

    'same as the one in licencing class but without the apppathcombine.  
    Private Shared Function CheckSchedTypeLicence(ByVal prodToCheck As enQUAVOVEXProducts) As Boolean
        Dim bLic As Boolean

        Try
            bLic = False

            Dim strAppName As String = "SchedulerStandard"
            ' The manager is always built for the Scheduler product. Only the Scheduler branch
            ' below reaches the initialise call.
            Dim objLic As New clsLicenceManager(clsLicenceManager.Product.Scheduler)
            Dim myProd As New clsProduct
            With myProd
                Select Case prodToCheck
                    Case enQUAVOVEXProducts.Scheduler
                        .RegProductName = "QUAVOVEX Scheduler"
                        .RegCallingApplication = "QUAVOVEX Perspective"
                        strAppName = "SchedulerStandard"
                        .RegInstallFolderName = "Installation\"
                        .RegInstallPath = "InstallPath"

                        .RegLicenceDrive = "LicenceFileDrive"
                        .RegLicenceDirectory = "LicenceFileDirectory"
                        .RegLicenceFilename = "LicenceFileName"
                        .RegBackupPath = "BackupPath"

                    Case enQUAVOVEXProducts.CA
                        'DONT NEED AS CHECKING ALREADY DONE
                        Return True
                    Case enQUAVOVEXProducts.Perspective
                        Return True

                    Case Else
                        Return False
                End Select
                ' Set after the Select, so only the Scheduler branch reaches this, since every
                ' other branch has already returned.
                .RegParentFolderName = "Software\QUAVABEX Ltd.\"
            End With
            ' Initialise must run after myProd is filled, because the manager reads its registry
            ' names from it.
            objLic.InitializeLicenceManager("", True, myProd)

            ' Nothing from GetLicenceDetails means no usable licence. Any returned object is taken
            ' as licensed.
            If objLic.GetLicenceDetails(strAppName, True, True) Is Nothing Then
            Else
                bLic = True
            End If

            Return bLic
        Catch e As Exception
            Return False
        End Try

    End Function

#End Region

End Class
