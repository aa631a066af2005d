' Adds search, help, window-placement, update-notice and recent-file behaviour to the annotation
' control, driven by the currently open file and by registry values. For the guidance and
' manufacturer searches, the document type of m_strFilename selects a registry key under HKLM and
' a CHM name, and the CHM is opened in its search view only if it exists on disk. Window state is
' saved to registry values by SetWindowSize and read back by GetWindowSize through three
' properties that write a 0 default whenever a stored value will not parse. The online update
' check ends in m_objOnlineUpdates_GetVersionsCompleted, which builds m_strUpdateMessage and then
' stamps it into the start-up page via StampUpdatesText.
Option Strict Off
Option Explicit On
Imports MineVel.ucAnnotationControl
Imports QuadeLix
Imports QuadeLix.clsQUAVOVEXOnlineUpdates

Partial Public Class ucAnnotationControl
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    'Storage for the file current being described

    'MRU routines

    'Storage of registry entries
    Private Const CONST_REG_MRUKEY As String = "MRU"

    ''' <summary>
    ''' Two values: 0 for API and 1 for standalone.
    ''' </summary>
    Private Enum OpeningMode As Integer
        [API] = 0
        Standalone = 1
    End Enum

    ''' <summary>
    ''' The first three values (0 to 2) are the same as the tcMain indices that ViewHelpFromForm
    ''' maps to clause, guidance and manufacturer help topics.
    ''' </summary>
    Enum ViewTab As Integer
        Annotations = 0
        Guidance = 1
        ManufacturersInfo = 2
        StartUp = 3
    End Enum

    ''' <summary>
    ''' Handler signature for listeners that receive the Annotation that was selected.
    ''' </summary>
    Public Delegate Sub AnnotationSelectedEventHandler(ByVal ann As Annotation)

#End Region

    ''' <summary>
    ''' Nothing happens when m_strFilename does not exist on disk. Specifier and scheduler documents
    ''' each get their own registry key and guidance CHM. Any other document type gets a message box
    ''' instead.
    ''' </summary>
    Private Sub ShowGuidanceSearch()
        Dim strRegKey As String = ""
        Dim strChmName As String = ""

        If My.Computer.FileSystem.FileExists(m_strFilename) Then
            Select Case GetDocType(m_strFilename)
                Case FileTypes.Specifier
                    Dim eSpecType As SpecFileTypes = GetSpecType(m_strFilename)

                    'Check we have a registry key
                    Select Case eSpecType
                        ' Each specification type has its own Options key, which is read below for
                        ' its library folder.
                        Case SpecFileTypes.Landscape
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Options"
                            strChmName = "QUAVOVEXGuidance_Ls.chm"
                        Case SpecFileTypes.Building
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Options"
                            strChmName = "QUAVOVEXGuidance_Bd_Full.chm"
                        Case SpecFileTypes.ES
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Options"
                            strChmName = "QUAVOVEXGuidance_ES_Full.chm"
                        ' With an empty CHM name the combined path is only the folder, and
                        ' File.Exists is false for a folder, so nothing opens for these types.
                        Case Else
                            strRegKey = ""
                            strChmName = ""
                    End Select

                    'OK, if we have a full  regkey path, we must be ES, Bd or Ls.
                    'So we can attempt to show search in SBCAS
                    Try
                        ' The key is opened read-only. A missing key becomes an exception here,
                        ' and the empty Catch below swallows it silently.
                        Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                        If rk Is Nothing Then
                            Throw New Exception("The registry key: " & strRegKey & " doesn't exist")
                        End If

                        ' Specification products keep their library folder under the value
                        ' QUAVOVEXLibLocation. The scheduler block below reads QUAVOVEXLibraryPath
                        ' instead, so the two blocks are not interchangeable.
                        Dim strCHMFullPath As String = IO.Path.Combine(CType(rk.GetValue("QUAVOVEXLibLocation"), String), strChmName)

                        ' If the CHM is not installed, the search fails quietly. A missing
                        ' QUAVOVEXLibLocation value gives Nothing, which makes Path.Combine throw,
                        ' and that is also absorbed by the Catch.
                        If IO.File.Exists(strCHMFullPath) Then
                            ' HelpNavigator.Find opens the CHM at its search page instead of at a
                            ' topic.
                            System.Windows.Forms.Help.ShowHelp(Me, strCHMFullPath, HelpNavigator.Find, "")
                        End If
                        End Using

                    Catch ex As Exception
                    End Try


                ' All scheduler document types share one Operation key. Only Preliminaries picks a
                ' different CHM, and every other scheduler type falls back to the main scheduler
                ' guidance file.
                Case FileTypes.Scheduler
                    Dim eSchedType As SchedFileTypes = GetSchedType(m_strFilename)
                    'Check we have a registry key
                    Select Case eSchedType
                        Case SchedFileTypes.Scheduler
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Operation"
                            strChmName = "QUAVOVEXGuidance_S.chm"
                        Case SchedFileTypes.Preliminaries
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Operation"
                            strChmName = "QUAVOVEXGuidance_P.chm"
                        Case Else
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Operation"
                            strChmName = "QUAVOVEXGuidance_S.chm"
                    End Select

                    Try
                        Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                        If rk Is Nothing Then
                            Throw New Exception("The registry key: " & strRegKey & " doesn't exist")
                        End If

                        ' This branch reads the library folder from QUAVOVEXLibraryPath, not
                        ' QUAVOVEXLibLocation.
                        Dim strCHMFullPath As String = IO.Path.Combine(CType(rk.GetValue("QUAVOVEXLibraryPath"), String), strChmName)

                        If IO.File.Exists(strCHMFullPath) Then
                            System.Windows.Forms.Help.ShowHelp(Me, strCHMFullPath, HelpNavigator.Find, "")
                        End If
                        End Using

                    Catch ex As Exception
                    End Try

                Case Else
                    ' The message box appears only when the file exists but is neither a specifier
                    ' nor a scheduler document.
                    MsgBox("Search is only available on Spec and Sched documents", MsgBoxStyle.OkOnly, "Annotator - an QUAVOVEX Tool")

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Looks up the manufacturer-information CHM for the current document and opens its search
    ''' view. Files that are missing or of another type exit without any message.
    ''' </summary>
    Private Sub ShowManufSearch()
        Dim strRegKey As String = ""
        Dim strChmName As String = ""

        If My.Computer.FileSystem.FileExists(m_strFilename) Then
            ' A forced garbage collection and a pass through pending window messages both run
            ' before the registry lookup begins.
            System.GC.Collect()
            System.Windows.Forms.Application.DoEvents()
            Select Case GetDocType(m_strFilename)
                Case FileTypes.Specifier
                    Dim eSpecType As SpecFileTypes = GetSpecType(m_strFilename)
                    'Check we have a registry key

                    Select Case eSpecType
                        ' There is no Case Else here, so other specification types keep empty
                        ' strings for both the key and the CHM name.
                        Case SpecFileTypes.Building
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Options"
                            strChmName = "QUAVOVEXPlus_full.chm"
                        Case SpecFileTypes.Landscape
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Options"
                            strChmName = "QUAVOVEXPlus_l.chm"
                        Case SpecFileTypes.ES
                            strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Options"
                            ' This name is passed to Path.Combine as it stands, so the existence
                            ' check below decides whether anything opens for ES documents.
                            strChmName = "Check for ESPLUS"
                    End Select

                    'OK, if we have a full  regkey path, we must be ES, Bd or Ls.
                    'So we can attempt to show search in SBCAS
                    Try
                        Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                        If rk Is Nothing Then
                            Throw New Exception("The registry key: " & strRegKey & " doesn't exist")
                        End If

                        Dim strCHMFullPath As String = IO.Path.Combine(CType(rk.GetValue("QUAVOVEXLibLocation"), String), strChmName)

                        If IO.File.Exists(strCHMFullPath) Then
                            ' For specifier documents the CHM opens through modAnnot.HTMLHelp with
                            ' the search command, not through Help.ShowHelp as in the scheduler
                            ' branch.
                            Call modAnnot.HTMLHelp(Me.Handle, strCHMFullPath, HTMLHelpCommand.HH_DISPLAY_SEARCH, 0) 'Press ^F in manufacturers info tab
                        End If
                        End Using

                    Catch ex As Exception
                    End Try

                ' Scheduler documents use the Building specifier's Options key and full CHM. Their
                ' manufacturer search therefore depends on that product's registry entry and
                ' library folder.
                Case FileTypes.Scheduler
                    'Check we have a registry key

                    strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Options"
                    strChmName = "QUAVOVEXPlus_full.chm"

                    Try
                        Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                        If rk Is Nothing Then
                            Throw New Exception("The registry key: " & strRegKey & " doesn't exist")
                        End If

                        Dim strCHMFullPath As String = IO.Path.Combine(CType(rk.GetValue("QUAVOVEXLibLocation"), String), strChmName)

                        If IO.File.Exists(strCHMFullPath) Then
                            System.Windows.Forms.Help.ShowHelp(Me, strCHMFullPath, HelpNavigator.Find, "")
                        End If
                        End Using

                    Catch ex As Exception
                    End Try

                Case Else
                    Exit Sub

            End Select

        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Focus has to reach the guidance browser before Ctrl+F is sent. DoEvents lets the Select take
    ''' effect, so that SendKeys targets wbGuidance and opens its find box.
    ''' </summary>
    Private Sub tsbSearchGuidance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSearchGuidance.Click
        wbGuidance.Select()
        System.Windows.Forms.Application.DoEvents()
        SendKeys.Send("^f")
    End Sub

    ''' <summary>
    ''' Works the same way as the guidance search button, but sends Ctrl+F to the manufacturer
    ''' browser.
    ''' </summary>
    Private Sub tsbSearchManuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSearchManuf.Click
        wbManuf.Select()
        System.Windows.Forms.Application.DoEvents()
        SendKeys.Send("^f")

    End Sub

    ''' <summary>
    ''' Writes m_strUpdateMessage into the element with id Update on the start-up page, and only
    ''' while that page is visible. If the document or the element is not there, the exception is
    ''' swallowed and the page stays unchanged.
    ''' </summary>
    Private Sub StampUpdatesText()
        Try
            If wbStartUp.Visible = True Then
                Dim he As HtmlElement = wbStartUp.Document.GetElementById("Update")

                ' Unknown and None messages are plain text and go in as InnerText. The Available
                ' message holds an anchor tag, so it needs InnerHtml to render as a link.
                Select Case m_objOnlineUpdates.SoftwareUpdateAvailable
                    Case enUpdate.Unknown 'Unknown (no connectin, firewall issue, problem on the pages)
                        he.InnerText = m_strUpdateMessage
                    Case enUpdate.None 'No
                        he.InnerText = m_strUpdateMessage
                    Case enUpdate.Available 'Yes
                        he.InnerHtml = m_strUpdateMessage
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "GetVersions"

    ''' <summary>
    ''' Raised when the online version check finishes. It maps SoftwareUpdateAvailable to a message,
    ''' shows it on the start-up page, and then, if requested, opens the info page in the browser.
    ''' </summary>
    Private Sub m_objOnlineUpdates_GetVersionsCompleted() _
            Handles m_objOnlineUpdates.GetVersionsCompleted

        Dim strInfoURL As String = ""

        Select Case m_objOnlineUpdates.SoftwareUpdateAvailable
            Case enUpdate.Unknown 'Unknown (no connectin, firewall issue, problem on the pages)
                m_strUpdateMessage = "Update information not available"
            Case enUpdate.None 'No
                m_strUpdateMessage = "Your software is currently up to date"
            Case enUpdate.Available 'Yes
                ' The link carries a fixed product name, the executing assembly's version and the
                ' volume serial from GetVolumeSerial as query parameters. String.Format turns the
                ' Version object into text.
                strInfoURL = String.Format("{0}?Product={1}&Version={2}&KeyString={3}", m_objOnlineUpdates.InfoURL, "NorroVio", Reflection.Assembly.GetExecutingAssembly.GetName.Version, GetVolumeSerial(""))
                m_strUpdateMessage = "An update is available"
                ' The message is wrapped in an anchor that opens in a new window, which is why
                ' StampUpdatesText uses InnerHtml for this case.
                m_strUpdateMessage = "<a href =" & strInfoURL & _
                " target=""_blank"">" & m_strUpdateMessage & "</a>"
            Case Else
                m_strUpdateMessage = "Update information not available"
        End Select

        ' The message must be set before this call, because StampUpdatesText only reads
        ' m_strUpdateMessage.
        StampUpdatesText()

        Try
            If m_boolCheckUpdates Then
                ' The flag is cleared before the browser launch, so a later completion does not
                ' open the page again even if this launch fails.
                m_boolCheckUpdates = False
                ' If InfoURL is empty, strInfoURL keeps whatever the Select above gave it: the
                ' link from the Available case, or an empty string.
                If m_objOnlineUpdates.InfoURL <> "" Then
                    strInfoURL = String.Format("{0}?Product={1}&Version={2}&KeyString={3}", m_objOnlineUpdates.InfoURL, "NorroVio", Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString, GetVolumeSerial(""))
                End If
                ' Any exception from starting the browser is caught and the method just exits.
                System.Diagnostics.Process.Start(strInfoURL)
            End If
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Only the IsMaximised value is written, as 1. The stored Width, Height, Left and Top stay at
    ''' their last normal-state values. Any registry error is ignored.
    ''' </summary>
    Private Sub PersistWindowPosition(ByVal boolMaxamised As Boolean)
        Try
            SetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", 1, REG_SZ)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records a normal (not maximised) window by setting IsMaximised to 0 and storing its bounds.
    ''' Unlike the maximised overload, a registry failure here goes back to the caller.
    ''' </summary>
    Private Sub PersistWindowPosition(ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal intLeft As Integer, ByVal intTop As Integer)
        SetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", 0, REG_SZ)
        SetKeyValue(CONST_REG_SIZEKEY, "Width", intWidth, REG_SZ)
        SetKeyValue(CONST_REG_SIZEKEY, "Height", intHeight, REG_SZ)
        SetKeyValue(CONST_REG_SIZEKEY, "Left", intLeft, REG_SZ)
        SetKeyValue(CONST_REG_SIZEKEY, "Top", intTop, REG_SZ)

    End Sub

    ''' <summary>
    ''' Restores the parent form from the stored values. It must run while ParentForm is set, and
    ''' before the form is shown for StartPosition to apply.
    ''' </summary>
    Public Sub GetWindowSize()
        If Me.FormStartUpIsMaximised = True Then
            Me.ParentForm.WindowState = FormWindowState.Maximized
        Else
            Me.ParentForm.WindowState = FormWindowState.Normal
            Dim pt As Point = Me.FormStartUpPosition
            Dim sz As Point = Me.FormStartUpSize
            ' A stored size of 0 by 0 means nothing was saved, or the values would not parse. For
            ' example, a missing Width is written back as 0 and read as 0, so Windows picks the
            ' location here.
            If sz = New Point(0, 0) Then
                Me.ParentForm.StartPosition = FormStartPosition.WindowsDefaultLocation
            Else
                Me.ParentForm.StartPosition = FormStartPosition.Manual
                Me.ParentForm.Location = pt
                Me.ParentForm.Size = sz
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Normal and Maximized are saved. A minimised form leaves the registry as it was, so the
    ''' last visible state is restored.
    ''' </summary>
    Public Sub SetWindowSize()
        Select Case Me.ParentForm.WindowState
            Case FormWindowState.Normal
                PersistWindowPosition(Me.ParentForm.Width, Me.ParentForm.Height, Me.ParentForm.Left, Me.ParentForm.Top)
            Case FormWindowState.Maximized
                PersistWindowPosition(True)
        End Select
    End Sub

    ''' <summary>
    ''' Reads Left and Top from the Sizes key. Each value that will not parse as an integer is
    ''' replaced in the registry with 0, and its coordinate is returned as 0.
    ''' </summary>
    Private ReadOnly Property FormStartUpPosition() As Point
        Get
            Dim pt As New Point(0, 0)
            Dim intY As Integer = 0
            Dim intX As Integer = 0

            Try
                If Integer.TryParse(GetKeyValue("Sizes", "Left", False), intX) = False Then
                    SetKeyValue("Sizes", "Left", 0, REG_SZ)
                End If

                If Integer.TryParse(GetKeyValue("Sizes", "Top", False), intY) = False Then
                    SetKeyValue("Sizes", "Top", 0, REG_SZ)
                End If

                pt.X = intX
                pt.Y = intY
            Catch ex As Exception

            End Try

            Return pt
        End Get
    End Property

    ''' <summary>
    ''' Returns width in X and height in Y. Unparsable values are reset to 0 in the registry, and
    ''' that is the 0 by 0 sentinel GetWindowSize checks for.
    ''' </summary>
    Private ReadOnly Property FormStartUpSize() As Point
        Get
            Dim pt As New Point(0, 0)
            Dim intWidth As Integer = 0
            Dim intHeight As Integer = 0

            Try
                If Integer.TryParse(GetKeyValue(CONST_REG_SIZEKEY, "Width", False), intWidth) = False Then
                    SetKeyValue(CONST_REG_SIZEKEY, "Width", 0, REG_SZ)
                End If
                If Integer.TryParse(GetKeyValue(CONST_REG_SIZEKEY, "Height", False), intHeight) = False Then
                    SetKeyValue(CONST_REG_SIZEKEY, "Height", 0, REG_SZ)
                End If

                pt.X = intWidth
                pt.Y = intHeight
            Catch ex As Exception

            End Try

            Return pt
        End Get
    End Property

    ''' <summary>
    ''' Only a stored value of exactly 1 means maximised. Any other number, or text that will not
    ''' parse, counts as not maximised, and unparsable text is overwritten with 0.
    ''' </summary>
    Private ReadOnly Property FormStartUpIsMaximised() As Boolean
        Get
            Dim boolIsMax As Boolean = False
            Dim intMax As Integer = 0

            Try
                If Integer.TryParse(GetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", False), intMax) = False Then
                    SetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", 0, REG_SZ)
                End If

                If intMax = 1 Then
                    boolIsMax = True
                Else
                    boolIsMax = False
                End If
            Catch ex As Exception

            End Try

            Return boolIsMax
        End Get
    End Property

    'HELP ABOUT AND DEV ROUTINES HERE
    Private Sub ViewHelp()
        ' Opens the help file from MakeResource at the welcome topic.
        Help.ShowHelp(Me, MakeResource(enResType.HelpFilePath, ""), HelpNavigator.Topic, "AnnotatorWelcome.htm")
        Exit Sub
    End Sub

    'Display topcis with respect to the form active (tab or welcome page)
    Private Sub ViewHelpFromForm()
        ' While the start-up browser is visible, the welcome topic is shown whichever tab is
        ' selected.
        If wbStartUp.Visible = True Then
            Help.ShowHelp(Me, MakeResource(enResType.HelpFilePath, ""), HelpNavigator.Topic, "AnnotatorWelcome.htm")
            Exit Sub
        End If

        ' Index 0 is the clause tab, 1 guidance and 2 manufacturer. Any other index falls back to
        ' the welcome topic.
        Select Case tcMain.SelectedIndex
            Case 0
                Help.ShowHelp(Me, MakeResource(enResType.HelpFilePath, ""), HelpNavigator.Topic, "AnnotatorClauseTab.htm")
            Case 1
                Help.ShowHelp(Me, MakeResource(enResType.HelpFilePath, ""), HelpNavigator.Topic, "AnnotatorGuidanceTab.htm")
            Case 2
                Help.ShowHelp(Me, MakeResource(enResType.HelpFilePath, ""), HelpNavigator.Topic, "AnnotatorManufacturerTab.htm")
            Case Else
                Help.ShowHelp(Me, MakeResource(enResType.HelpFilePath, ""), HelpNavigator.Topic, "AnnotatorWelcome.htm")
        End Select

    End Sub

    ''' <summary>
    ''' Opens the support page in the system's default browser through the shell.
    ''' </summary>
    Private Sub OpenOnlineDeveloperHelp()

        Dim strTarget As String = ""

        'Build URL
        strTarget = "http://www.vendor.example/support/annotator/"

        'Start up the browser
        Process.Start(strTarget)

    End Sub

    ''' <summary>
    ''' Shows the about form modally, passing the application caption and the executing assembly's
    ''' version string. CloseDiologTopmostCheck runs after it closes.
    ''' </summary>
    Private Sub ViewAboutBox()
        Dim f As System.Windows.Forms.Form
        f = New QuadeLix.frmAbout(g_strCaption, Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        f.ShowDialog()
        If f.DialogResult = System.Windows.Forms.DialogResult.OK Or System.Windows.Forms.DialogResult.Cancel Then
            CloseDiologTopmostCheck()
        End If

        f = Nothing
    End Sub

    ''' <summary>
    ''' The preview tree raises Lockdown, and the guidance view is disabled in response.
    ''' </summary>
    Private Sub tvFilePreview_Lockdown() Handles tvFilePreview.Lockdown
        'The SBC has changed (revision or library)
        'A save has occured (in the parent application)
        'A save has occured (in StandAlone mode)
        DisableGuidance()
    End Sub

    ''' <summary>
    ''' The tree's cache is reset before SyncGuidance runs, so guidance is synced against the
    ''' cleared cache.
    ''' </summary>
    Public Sub OFS_CACHE()
        'Only when quiting the application
        tvFilePreview.ForceCacheReset()
        SyncGuidance()
    End Sub

    ''' <summary>
    ''' Adds the path to two lists: the tool-strip MRU in m_MRU, and the registry MRU kept under the
    ''' MRU key.
    ''' </summary>
    Private Sub AddItemToMRU(ByVal strFilePath As String)
        'Add the item to the TS menu MRU
        m_MRU.AddMRUItem(strFilePath)
        'Add the item to the private routines (registry based) MRU
        Dim strTotalMRU As String = CStr(GetKeyValue(CONST_REG_MRUKEY, "MRUTotal", False))
        Dim intMaxMRUEntries As Int16
        ' If MRUTotal is missing or not a number, a limit of 5 is used and written back, so later
        ' reads and GetMRU find it.
        If Integer.TryParse(strTotalMRU, intMaxMRUEntries) = False Then
            'Set the default MRU count to 5
            intMaxMRUEntries = 5
            SetKeyValue(CONST_REG_MRUKEY, "MRUTotal", intMaxMRUEntries, REG_SZ)
        End If
        modAnnot.AddItemToMRU(strFilePath, intMaxMRUEntries, CONST_REG_MRUKEY)
    End Sub

    ''' <summary>
    ''' Returns the registry MRU entries, capped at MRUTotal. That limit falls back to 5 and is
    ''' persisted the same way as in AddItemToMRU.
    ''' </summary>
    Private Function GetMRU() As System.Collections.ArrayList
        Dim ar As New System.Collections.ArrayList
        Dim intMaxMRUEntries As Integer
        If Integer.TryParse(GetKeyValue(CONST_REG_MRUKEY, "MRUTotal", False), intMaxMRUEntries) = False Then
            'Set the default MRU count to 5
            intMaxMRUEntries = 5
            SetKeyValue(CONST_REG_MRUKEY, "MRUTotal", intMaxMRUEntries, REG_SZ)
        End If
        Return ReturnMRUCollection(intMaxMRUEntries, CONST_REG_MRUKEY)
    End Function

    ''' <summary>
    ''' Moves the guidance and manufacturer tab pages between tcMain and tcGuMa. Checked shows them
    ''' in the side panel. Unchecked collapses the panel and returns them to tcMain.
    ''' </summary>
    Private Sub btn_ShowHideGuMa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ShowHideGuMa.Click
        If btn_ShowHideGuMa.Checked = True Then 'show guidance OR manufacturers info
            sc_Main.Panel2Collapsed = False

            ' When TabGuidance and TabManuf both return Nothing, both pages go to the front of
            ' tcGuMa. Otherwise only the manufacturer page is inserted.
            If TabGuidance Is Nothing And TabManuf Is Nothing Then
                tcGuMa.TabPages.Insert(0, tpGuidance)
                tcGuMa.TabPages.Insert(1, tpManuf)

                tcMain.TabPages.Remove(tpGuidance)
                tcMain.TabPages.Remove(tpManuf)
            Else
                tcGuMa.TabPages.Insert(0, tpManuf)
            End If
            tcMain.SelectedIndex = 0
            tcGuMa.SelectedIndex = 0
            ' Runs the tab-specific setup for whichever page is now first in tcGuMa.
            SelectedTabDetails(tcGuMa.SelectedTab.Name)
            Exit Sub

        ElseIf btn_ShowHideGuMa.Checked = False Then 'hide guidance / manufacturers info
            sc_Main.Panel2Collapsed = True
            If TabGuidance Is Nothing Then
                ' The pages go back at indices 1 and 2, so tcMain again matches the ViewTab order
                ' that ViewHelpFromForm relies on.
                tcMain.TabPages.Insert(1, tpGuidance)
                tcMain.TabPages.Insert(2, tpManuf)
                tcGuMa.TabPages.Remove(tpGuidance)
            Else
                tcMain.TabPages.Insert(1, tpManuf)
            End If
            tcGuMa.TabPages.Remove(tpManuf)
            tcMain.SelectedIndex = 0
            tcGuMa.SelectedIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' When the manufacturer browser lands on the product-not-found page, it navigates straight on
    ''' to the default live product page.
    ''' </summary>
    Private Sub wbManuf_Navigated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles wbManuf.Navigated
        If e.Url.AbsolutePath = "/nbsproductdata/QUAVOVEXPlusNotFound.htm" Then
            wbManuf.Navigate("http://services.vendor.example/nbsproductdata/DefaultLive.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Each context-menu item is told apart by its Name, not by its reference.
    ''' </summary>
    Private Sub cms_treeView_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cms_treeView.ItemClicked
        If e.ClickedItem.Name = "tsmi_ExpandAllNodes" Then
            tvFilePreview.ExpandAll()
        ElseIf e.ClickedItem.Name = "tsmi_CollapseAllNodes" Then
            tvFilePreview.CollapseAll()
        ElseIf e.ClickedItem.Name = "tsmi_ViewInParentDoc" Then
            ' View-in-document does nothing when no node is selected or the node has no tag. A tag
            ' that is not a clsNodeTag makes CType throw.
            If tvFilePreview.SelectedNode Is Nothing = False Then
                Dim nt As clsNodeTag = CType(tvFilePreview.SelectedNode.Tag, clsNodeTag)
                If nt Is Nothing = False Then
                    Dim ann As Annotation = nt.Annotation
                    Dim strGroupKey As String = ann.Group
                    Dim strSectionKey As String = ann.SectionKey
                    Dim strClauseNumber As String = ann.Number
                    ' Opens the source document at the clause given by the annotation's group,
                    ' section key and clause number.
                    LaunchSpecificationAtClause(m_strFilename, strGroupKey, strSectionKey, strClauseNumber)
                End If
            End If
        End If
    End Sub
End Class
