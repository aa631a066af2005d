' A user control that previews a structured document in a tree (tvFilePreview), with startup and
' guidance browser panes, and handles its commands: opening and closing documents, copying a
' selected node's text as an annotation, export, find, tab switching and the always-on-top toggle.
' The host first picks a mode by calling InitForWinAPIApp, InitForShowOnceApp or
' InitForStandAlone, which sets m_enumOpenMode and hides file commands when embedded. OpenFile and
' the close handler then call SetToobarButtons so menus and toolbar follow whether a document is
' open. Many toolbar buttons just PerformClick a menu item, so one handler carries each action.
' Top-most state lives in My.Settings and g_bAlwaysOnTop, and dialogs drop and restore it around
' ShowDialog.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.ComponentModel
Imports MineVel.modAnnot
Imports MineVel.modWordtoHTML
Imports MineVel.AnnotationXML
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports DorvaBex
Imports QuadeLix
Imports MineVel.clsCreateDoc

Partial Public Class ucAnnotationControl
    Inherits System.Windows.Forms.UserControl

#Region "Events"

    ''' <summary>
    ''' Matches the NewTitle event, which OpenFile raises with the opened file's name and the close
    ''' handler raises with an empty string.
    ''' </summary>
    Public Delegate Sub NewTitleEventHandler(ByVal Title As String)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Reads the saved setting, not the parent form's live TopMost, so the two can differ while a
    ''' dialog has switched top-most off.
    ''' </summary>
    Public ReadOnly Property topMost() As Boolean
        Get
            Return My.Settings.boolAlwaysOnTop

        End Get
    End Property

#End Region

#Region "Objects"
    ''' <summary>
    ''' Declared WithEvents so its events can be handled. A fresh instance replaces it on each
    ''' manual update check and in InitForShowOnceApp.
    ''' </summary>
    Private WithEvents m_objOnlineUpdates As clsQUAVOVEXOnlineUpdates
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The fields are reset before InitializeComponent. After the designer build, resources load
    ''' and the clipboard is used by default. The hide-excluded menu follows its saved setting, and
    ''' registry options load last.
    ''' </summary>
    Public Sub New()
        m_boolCheckUpdates = False
        m_bValidLicence = False
        m_boolStartupUpdateChecked = False
        m_strUpdateMessage = ""
        CONST_REG_SIZEKEY = "Sizes"
        m_strSearchQuery = ""
        disposedValue = False

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Call InitResources()
        m_boolUseClipboard = True

        mnuToolsHideExcluded.Checked = My.Settings.boolHideExcludedClauses
        ' Lets script in the startup and guidance pages call this control's public members through
        ' window.external.
        wbStartUp.ObjectForScripting = Me
        wbGuidance.ObjectForScripting = Me
        'This Implements the startup options. When additional startup options are added to the options screen
        ' those options should be added to this subprocedure as well
        LoadOptionsFromReg()
    End Sub

    ''' <summary>
    ''' Configures embedded use: file, close and pin commands are hidden and the copy button is
    ''' relabelled. ParentForm must already be set, because its TopMost is cleared here.
    ''' </summary>
    Public Sub InitForWinAPIApp()
        m_enumOpenMode = OpeningMode.API

        tsbOpen.Visible = False
        tsbTopMost.Visible = False
        tsbClose.Visible = False
        Me.ParentForm.TopMost = False

        ToolStripLine1.Visible = False
        ToolStripLine2.Visible = False
        mnuFileOpen.Visible = False
        mnuFileClose.Visible = False
        mnuToolsAlwaysOnTop.Visible = False
        btnCopy.Text = "Annotate"

    End Sub

    ''' <summary>
    ''' Same embedded mode as InitForWinAPIApp, plus an update object with the "Embed" licence
    ''' string. The start tab and annotation are stored for later: OpenFile passes m_objAnnOnStartUp
    ''' to OpenDoc, and DisplayStartUpItem reads m_enViewTabOnStartUp.
    ''' </summary>
    Public Sub InitForShowOnceApp(Optional ByVal tabOnStartUp As ViewTab = ViewTab.Annotations, Optional ByVal objAnnOnStartUp As Annotation = Nothing)
        m_enumOpenMode = OpeningMode.API

        'initialise updates object for an embedded application e.g. if annotator called from waf
        Dim strLicence As String = "Embed"
        m_objOnlineUpdates = New clsQUAVOVEXOnlineUpdates(True, "NorroVio", strLicence)
        m_enViewTabOnStartUp = tabOnStartUp
        m_objAnnOnStartUp = objAnnOnStartUp

        tsbOpen.Visible = False
        tsbClose.Visible = False
        ToolStripSeparator3.Visible = False
        tsbTopMost.Visible = False
        Me.ParentForm.TopMost = False

        mnuFileOpen.Visible = False
        mnuFileClose.Visible = False
        mnuToolsAlwaysOnTop.Visible = False
        ToolStripLine1.Visible = False
        ToolStripLine2.Visible = False
        btnCopy.Text = "Annotate"
        tsbCopy.ToolTipText = "Annotate"
    End Sub

    ''' <summary>
    ''' Standalone mode loads the most-recently-used list into clsMRU before showing the startup
    ''' page. DoEvents then lets pending window messages run before control returns to the host.
    ''' </summary>
    Public Sub InitForStandAlone()
        m_enumOpenMode = OpeningMode.Standalone

        'load mru
        Dim lstMRU As Collections.ArrayList = GetMRU()
        m_MRU = New clsMRU(lstMRU)

        'start up page
        ShowStartupPage()
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' With boolAddToClipboard False, CopyToClipboard still raises AnnotationSelected but leaves
    ''' the clipboard untouched. An empty caption keeps the current button text.
    ''' </summary>
    Public Sub SetCopyButton(ByVal boolAddToClipboard As Boolean, Optional ByVal strButtonTxt As String = "")
        m_boolUseClipboard = boolAddToClipboard

        If strButtonTxt <> "" Then
            btnCopy.Text = strButtonTxt

        End If

    End Sub

    ''' <summary>
    ''' Applies the saved top-most state to the parent form and keeps both pin images in step with
    ''' it. The guidance/manufacturer toggle stays disabled until SetToobarButtons(True) runs on a
    ''' successful open.
    ''' </summary>
    Private Sub ucAnnotate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        System.Windows.Forms.Application.DoEvents()

        'set on top status based on settings
        Me.ParentForm.TopMost = My.Settings.boolAlwaysOnTop
        mnuToolsAlwaysOnTop.Checked = My.Settings.boolAlwaysOnTop
        tsbTopMost.Checked = mnuToolsAlwaysOnTop.Checked
        If tsbTopMost.Checked Then
            tsbTopMost.Image = My.Resources.pin_on
            mnuToolsAlwaysOnTop.Image = My.Resources.pin_on
        Else
            tsbTopMost.Image = My.Resources.pin_off
            mnuToolsAlwaysOnTop.Image = My.Resources.pin_off
        End If

        btn_ShowHideGuMa.Enabled = False

        'Set renderers to QUAVOVEX Menu Renderer for flat toolstrips
        'NOTE - Designer view does not reflect actual objects due to their Menu Renderer
        'QUAVOVEX Menu Render bass require selecting containing toolstrip in code and setting its renderer
        tsClauseFind.Renderer = New System.Windows.Forms.ToolStripProfessionalRenderer(New QUAVOVEXColorTable)
        tsGuidanceNav.Renderer = New System.Windows.Forms.ToolStripProfessionalRenderer(New QUAVOVEXColorTable)
        tsManufNav.Renderer = New System.Windows.Forms.ToolStripProfessionalRenderer(New QUAVOVEXColorTable)

    End Sub

    ''' <summary>
    ''' Any exception from GenerateStartupPage is shown in a message box instead of propagating to
    ''' the caller.
    ''' </summary>
    Private Sub ShowStartupPage()
        wbStartUp.BringToFront()

        Try
            GenerateStartupPage()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' For each of four Display keys under the current user, opened writable, sets WindowDiag to
    ''' the string "True" when its current value compares equal to False. A key that does not exist
    ''' is skipped.
    ''' </summary>
    Private Sub EnableGuidance()
        Dim WhereToLook As Microsoft.Win32.RegistryKey
        'alter building registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Display", True)
        If WhereToLook IsNot Nothing Then
            If WhereToLook.GetValue("WindowDiag") = False Then
                WhereToLook.SetValue("WindowDiag", "True")
            End If
            WhereToLook.Close()
        End If

        WhereToLook = Nothing

        'alter landscape registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Display", True)
        If WhereToLook IsNot Nothing Then
            If WhereToLook.GetValue("WindowDiag") = False Then
                WhereToLook.SetValue("WindowDiag", "True")
            End If
            WhereToLook.Close()
        End If

        WhereToLook = Nothing

        'alter es registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Display", True)
        If WhereToLook IsNot Nothing Then
            If WhereToLook.GetValue("WindowDiag") = False Then
                WhereToLook.SetValue("WindowDiag", "True")
            End If
            WhereToLook.Close()
        End If

        WhereToLook = Nothing

        'alter scheduler registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Display", True)
        If WhereToLook IsNot Nothing Then
            If WhereToLook.GetValue("WindowDiag") = False Then
                WhereToLook.SetValue("WindowDiag", "True")
            End If
            WhereToLook.Close()
        End If

        WhereToLook = Nothing
    End Sub

    ''' <summary>
    ''' Unlike EnableGuidance, this writes "False" to every existing key without checking its
    ''' current value. It also clears m_bValidLicence.
    ''' </summary>
    Private Sub DisableGuidance()
        'Return the registry value to false
        Dim WhereToLook As Microsoft.Win32.RegistryKey
        'alter building registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Display", True)
        If WhereToLook IsNot Nothing Then
            WhereToLook.SetValue("WindowDiag", "False")
            WhereToLook.Close()
        End If

        WhereToLook = Nothing

        'alter landscape registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Display", True)
        If WhereToLook IsNot Nothing Then
            WhereToLook.SetValue("WindowDiag", "False")
            WhereToLook.Close()
        End If

        WhereToLook = Nothing

        'alter es registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Display", True)
        If WhereToLook IsNot Nothing Then
            WhereToLook.SetValue("WindowDiag", "False")
            WhereToLook.Close()
        End If

        WhereToLook = Nothing

        'alter scheduler registry key
        WhereToLook = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Display", True)
        If WhereToLook IsNot Nothing Then
            WhereToLook.SetValue("WindowDiag", "False")
            WhereToLook.Close()
        End If

        WhereToLook = Nothing

        m_bValidLicence = False
    End Sub

    ''' <summary>
    ''' Depth-first pre-order walk that returns each node's FullPath followed by its descendants.
    ''' Example: root A with children B and C gives "A", "A\B", "A\C" with the default path
    ''' separator. An empty collection returns an empty list.
    ''' </summary>
    Private Function PopulateList(ByVal colNodes As TreeNodeCollection) As List(Of String)
        Dim l As New List(Of String)
        For Each t As TreeNode In colNodes
            l.Add(t.FullPath)
            If t.Nodes.Count > 0 Then l.AddRange(PopulateList(t.Nodes))
        Next
        Return l
    End Function

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Call CopyToClipboard()
    End Sub

    ''' <summary>
    ''' Does nothing while g_bDisableAnnotationButton is set (DisplayStartUpItem sets it for
    ''' guidance and manufacturer start tabs). It also does nothing when no node is selected, the
    ''' node has no tag, or its CopyText attribute is empty.
    ''' </summary>
    Private Sub CopyToClipboard()
        If g_bDisableAnnotationButton = True Then
            Exit Sub
        End If

        If tvFilePreview.SelectedNode Is Nothing = True Then
            Exit Sub
        End If

        Dim objTag As clsNodeTag = tvFilePreview.SelectedNode.Tag
        If objTag Is Nothing = False Then
            'Get the copy text
            Dim strText As String = objTag.XmlAttributes("CopyText")
            'If text is not nothing then change all \ in the string to / else the /n will be
            'removed as this signifies a carriage return see FormatDisplayString
            If strText <> "" Then

                'change \ to /
                strText = strText.Replace("\", "/")
                'format the text as the display string will be used in its html format again
                'this changes the <p>, <r>, <i> etc to actual values
                strText = FormatDisplayString(strText)
                'set the text to the clipboard
                If m_boolUseClipboard = True Then
                    ' Skipped when SetCopyButton has turned clipboard use off. AnnotationSelected
                    ' below is raised either way, so the host still receives the annotation.
                    My.Computer.Clipboard.SetText(strText)
                End If

                RaiseEvent AnnotationSelected(objTag.Annotation)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables every document-dependent command together. Opening selects the first tab
    ''' and checks the clause commands. Closing clears all tab checks and disables copying.
    ''' </summary>
    Private Sub SetToobarButtons(ByVal boolIsOpen As Boolean)
        tsbClause.Enabled = boolIsOpen
        mnuFileClose.Enabled = boolIsOpen
        mnuFileExport.Enabled = boolIsOpen
        mnuToolsClause.Enabled = boolIsOpen
        mnuToolsGuidance.Enabled = boolIsOpen
        mnuToolsManuf.Enabled = boolIsOpen
        mnuToolsAnnoReport.Enabled = boolIsOpen
        mnuToolsFind.Enabled = boolIsOpen

        ' Reads m_strFilename, so callers set it first. OpenFile does so, and the close handler
        ' calls this before clearing the name, so the previous file's type still applies.
        If modAnnot.GetDocType(m_strFilename) = FileTypes.QUAVOVEXCreate Then
            mnuToolsHideExcluded.Enabled = False
        Else
            mnuToolsHideExcluded.Enabled = boolIsOpen
        End If

        tsbClose.Enabled = boolIsOpen
        tsbExport.Enabled = boolIsOpen
        tsbReport.Enabled = boolIsOpen
        tsbFind.Enabled = boolIsOpen
        tsbGuidance.Enabled = boolIsOpen
        tsbManuf.Enabled = boolIsOpen

        If boolIsOpen Then
            tcMain.SelectTab(0)
            tsbClause.Checked = True
            mnuToolsClause.Checked = True
            btn_ShowHideGuMa.Enabled = True

        Else
            tsbClause.Checked = False
            tsbGuidance.Checked = False
            tsbManuf.Checked = False
            mnuToolsClause.Checked = False
            mnuToolsGuidance.Checked = False
            mnuToolsManuf.Checked = False
            btnCopy.Enabled = False
            tsbCopy.Enabled = False
            btn_ShowHideGuMa.Enabled = False

        End If

        'annotation report has not been implemeted in the mainline yet
        tsbReport.Enabled = False
        mnuToolsAnnoReport.Enabled = False

    End Sub


    ''' <summary>
    ''' When top-most is saved as on, sets g_bAlwaysOnTop and clicks the menu, which toggles the
    ''' form off (and saves False) before a dialog opens. CloseDiologTopmostCheck later uses the
    ''' flag to click it back on.
    ''' </summary>
    Private Sub OpenDiologTopmostCheck()
        If Me.topMost = True Then
            'setting this to true trick so the dailog toggle works,
            g_bAlwaysOnTop = True
            'if true is set first the toggle will not work hence setting false to true, and able to toggle
            mnuToolsAlwaysOnTop.PerformClick()
        Else
            g_bAlwaysOnTop = False
        End If

    End Sub

    ''' <summary>
    ''' One more click toggles top-most back on. This only happens when OpenDiologTopmostCheck
    ''' turned it off.
    ''' </summary>
    Private Sub CloseDiologTopmostCheck()
        If g_bAlwaysOnTop = True Then
            mnuToolsAlwaysOnTop.PerformClick()
        End If

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        'kill top most.
        OpenDiologTopmostCheck()

        'button clciked show the about box
        Call ViewAboutBox()
    End Sub

    Private Sub OnlineSupportForDevelopersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupport.Click
        OpenOnlineDeveloperHelp()
    End Sub

    ''' <summary>
    ''' In API mode the licence string is "API", otherwise it is empty. Creating the object is the
    ''' whole check; m_boolCheckUpdates marks that the user asked for it.
    ''' </summary>
    Private Sub mnuCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckForUpdates.Click

        m_boolCheckUpdates = True
        'initialise updates object for a standalone app
        Dim strLicence As String = ""
        If m_enumOpenMode = OpeningMode.API Then
            strLicence = "API"
        End If
        m_objOnlineUpdates = New clsQUAVOVEXOnlineUpdates(True, "NorroVio", strLicence)
    End Sub

    ''' <summary>
    ''' Top-most is dropped so the modal options dialog is not hidden behind the control's form,
    ''' then restored after the dialog closes.
    ''' </summary>
    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        OpenDiologTopmostCheck()
        Dim frmOpt As New frmOptions()
        frmOpt.ShowDialog()
        'Cancel or Ok 
        If frmOpt.DialogResult = Windows.Forms.DialogResult.Cancel Or DialogResult.OK Then
            'now restart the topmost
            CloseDiologTopmostCheck()
        End If
    End Sub

    Private Sub tsbExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExport.Click
        ExportAs()
    End Sub

    ''' <summary>
    ''' Showing the find bar rebuilds m_listKeys from the whole current tree, so a search always
    ''' covers the document now loaded.
    ''' </summary>
    Private Sub FindToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsFind.Click
        If Me.pnlFindToolBar.Visible = False Then
            Me.pnlFindToolBar.Visible = True
            Me.tsbFind.Checked = True
            m_listKeys = PopulateList(tvFilePreview.Nodes)
        Else
            Me.pnlFindToolBar.Visible = False
            Me.tsbFind.Checked = False
        End If

    End Sub

    Private Sub mnuToolsAlwaysOnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsAlwaysOnTop.Click
        Call AlwaysOnTopClicked()
    End Sub

    ''' <summary>
    ''' Toggles on the parent form's actual TopMost rather than on any checked state. If an
    ''' exception occurs, the buttons and setting fall back to off. The Finally block saves the
    ''' setting in every case.
    ''' </summary>
    Private Sub AlwaysOnTopClicked()
        Try
            If Me.ParentForm.TopMost = False Then
                Me.ParentForm.TopMost = True
                Me.tsbTopMost.Checked = True
                Me.tsbTopMost.Image = My.Resources.pin_on
                Me.mnuToolsAlwaysOnTop.Image = My.Resources.pin_on
                My.Settings.boolAlwaysOnTop = True
            Else
                Me.ParentForm.TopMost = False
                Me.tsbTopMost.Checked = False
                Me.tsbTopMost.Image = My.Resources.pin_off
                Me.mnuToolsAlwaysOnTop.Image = My.Resources.pin_off
                My.Settings.boolAlwaysOnTop = False
            End If
        Catch ex As Exception
            Me.mnuToolsAlwaysOnTop.Checked = False
            Me.tsbTopMost.Checked = False
            Me.tsbTopMost.Image = My.Resources.pin_off
            My.Settings.boolAlwaysOnTop = False
        Finally
            My.Settings.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Closes the whole parent form, not just the document.
    ''' </summary>
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.ParentForm.Close()
    End Sub

    ''' <summary>
    ''' The filter holds eight description/pattern pairs, the first combining every extension. The
    ''' initial directory comes from the saved path, but only while that directory still exists.
    ''' </summary>
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click

        'open file for review
        Dim ofd As New OpenFileDialog()
        Dim strFilter As String = ""
        'Here the filter is defined -- If the Filter is change to alter the order effects the update annotations
        strFilter = "QUAVOVEX files (*.spec; *.stdspec; *.sdl; *.esspec; *.esstdspec; *.lspec; *.lstdspec; *.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm; *.sdlx; *.spex;)|" & _
            "*.spec; *.stdspec; *.sdl; *.esspec; *.esstdspec; *.lspec; *.lstdspec; *.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm; *.sdlx; *.spex; |"
        strFilter = strFilter & "Building files (*.spec; *.stdspec; *.prlm; *.stdprlm )|" & _
            "*.spec; *.stdspec; *.prlm; *.stdprlm |"
        strFilter = strFilter & "Landscape files (*.lspec; *.lstdspec; *.lprlm; *.lstdprlm )|" & _
            "*.lspec; *.lstdspec; *.lprlm; *.lstdprlm |"
        strFilter = strFilter & "ES files (*.esspec; *.esstdspec; *.esprlm; *.esstdprlm )|" & _
            "*.esspec; *.esstdspec; *.esprlm; *.esstdprlm |"
        strFilter = strFilter & "Scheduler files (*.sdl; *.plm)|*.sdl; *.plm|"
        strFilter = strFilter & "Preliminaries files (*.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm)|" & _
            "*.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm |"
        strFilter = strFilter & "Domestic Cost Tracking files (*.sdlx; )|" & _
            "*.sdlx |"
        strFilter = strFilter & "QUAVOVEX Create files (*.spex; )|" & _
            "*.spex;"

        ofd.Filter = strFilter

        ofd.CheckFileExists = True
        ofd.CheckPathExists = True
        ofd.Multiselect = False
        If My.Settings.strFilePath <> "" Then
            If My.Computer.FileSystem.DirectoryExists(My.Settings.strFilePath) = True Then
                ofd.InitialDirectory = My.Settings.strFilePath
            End If

        End If

        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OpenFile(ofd.FileName)
        End If
    End Sub

    ''' <summary>
    ''' On success, records the file in the MRU list (standalone only), updates the title, enables
    ''' commands and clears search lists. It also moves tabs: for the Create document type, guidance
    ''' and manufacturer tabs are detached into TabGuidance/TabManuf. For other types, tabs held
    ''' there are reinserted after the clause tab and the holders cleared, so the next Create file
    ''' can detach them again.
    ''' </summary>
    Public Sub OpenFile(ByVal strFilename As String)
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        m_strFilename = strFilename
        If tvFilePreview.OpenDoc(m_strFilename, m_objAnnOnStartUp) Then
            If m_enumOpenMode = OpeningMode.Standalone Then
                Call AddItemToMRU(m_strFilename)
            End If
            'show file being viewed in title part for standalone
            RaiseEvent NewTitle(My.Computer.FileSystem.GetName(m_strFilename))

            'turn off start up page
            wbStartUp.Visible = False
            SetToobarButtons(True)
            btnCopy.Visible = True

            'reinitialise search key list
            m_listKeys = New List(Of String)
            m_listResults = New List(Of String)

            ' The tabs are detached only when both holders are Nothing, that is, not already
            ' detached. When Create guidance is shown, only the manufacturer tab leaves tcMain.
            ' Otherwise both tabs leave tcGuMa or tcMain, whichever currently holds them according
            ' to the toggle.
            If modAnnot.GetDocType(m_strFilename) = FileTypes.QUAVOVEXCreate Then
                btn_ShowHideGuMa.Enabled = False
                sc_Main.Panel2Collapsed = True

                ' check to see if file contains *any* standards elements
                ' if containing only clauses and no standards elements, .spex will be viewed through modified guidance/manufacturer tabs
                ' otherwise default back to clauses, guidance, manufacturer regime

                If TabGuidance Is Nothing And TabManuf Is Nothing Then
                    If clsCreateDoc.ShowQUAVOVEXCreateGuidance = True Then
                        m_bValidLicence = True
                        TabManuf = tcMain.TabPages("tpManuf")
                        tcMain.TabPages.Remove(tpManuf)
                    Else
                        If btn_ShowHideGuMa.Checked = True Then
                            TabGuidance = tcGuMa.TabPages("tpGuidance")
                            tcGuMa.TabPages.Remove(tpGuidance)
                            TabManuf = tcGuMa.TabPages("tpManuf")
                            tcGuMa.TabPages.Remove(tpManuf)
                        Else
                            TabGuidance = tcMain.TabPages("tpGuidance")
                            tcMain.TabPages.Remove(tpGuidance)
                            TabManuf = tcMain.TabPages("tpManuf")
                            tcMain.TabPages.Remove(tpManuf)
                        End If
                    End If
                End If
            Else
                btn_ShowHideGuMa.Enabled = True
                ' reinstate guidance and manufacturers tabs upon reverting to alternative file
                If TabManuf Is Nothing = False Then
                    ' Positions 0 and 1 in tcGuMa, or 1 and 2 in tcMain, put the tabs back behind
                    ' the clause tab in the pane selected by the toggle.
                    If btn_ShowHideGuMa.Checked = True Then
                        sc_Main.Panel2Collapsed = False
                        If TabGuidance Is Nothing = False Then tcGuMa.TabPages.Insert(0, TabGuidance)
                        tcGuMa.TabPages.Insert(1, TabManuf)
                    Else
                        If TabGuidance Is Nothing = False Then tcMain.TabPages.Insert(1, TabGuidance)
                        tcMain.TabPages.Insert(2, TabManuf)
                    End If
                    TabGuidance = Nothing
                    TabManuf = Nothing
                End If
            End If

            'NEW code to display start-up clause, tab, or annotation
            DisplayStartUpItem()

        Else
            ' A read-only file gets a message only when it is a scheduler type, worded by its
            ' sub-type. Any other failure shows the permission message unless SuppressVersionError
            ' is set.
            Dim fileInfo As New FileInfo(m_strFilename)
            If fileInfo.IsReadOnly = True Then
                'schedules have a read only attribute set when they are opened in a diff version of schedules than this one is supposed to be opened with.
                If GetDocType(m_strFilename) = FileTypes.Scheduler Then
                    Dim enuSchedType As SchedFileTypes = GetSchedType(m_strFilename)
                    Dim strDocType As String = ""
                    Select Case enuSchedType
                        Case SchedFileTypes.Scheduler
                            strDocType = "schedule of work"
                        Case SchedFileTypes.Preliminaries
                            strDocType = "contract preliminaries"
                        Case Else
                            strDocType = "file"
                    End Select

                    MessageBox.Show("It has not been possible to view the " & strDocType & ". The file is read only.", "Annotator - an QUAVOVEX Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                If GlobalOptions.SuppressVersionError = False Then
                    MessageBox.Show("It has not been possible to open this document. Please ensure you have permission to open this document.", "Annotator - an QUAVOVEX Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        End If

        Cursor = System.Windows.Forms.Cursors.Default

        ' Resetting the flag here means a suppression covers only a single OpenFile call.
        GlobalOptions.SuppressVersionError = False

    End Sub

    ''' <summary>
    ''' Chooses the visible tab from the start tab given to InitForShowOnceApp. The guidance and
    ''' manufacturer tabs set g_bDisableAnnotationButton so copying does nothing there. Example:
    ''' ManufacturersInfo with a Create file shows the clause tab and leaves the flag unchanged.
    ''' </summary>
    Private Sub DisplayStartUpItem()

        Select Case m_enViewTabOnStartUp
            Case ViewTab.Annotations
                g_bDisableAnnotationButton = False
            Case ViewTab.Guidance
                ' deal with .spex versus standards filetypes differently
                If GetDocType(m_strFilename) = FileTypes.QUAVOVEXCreate Then
                    If clsCreateDoc.ShowQUAVOVEXCreateGuidance() = True Then
                        tcMain.SelectedTab = tpGuidance
                        g_bDisableAnnotationButton = True
                    Else
                        tcMain.SelectedTab = tpClause
                    End If
                Else
                    tcMain.SelectedTab = tpGuidance
                    g_bDisableAnnotationButton = True
                End If
            Case ViewTab.ManufacturersInfo
                If GetDocType(m_strFilename) = FileTypes.QUAVOVEXCreate Then
                    tcMain.SelectedTab = tpClause
                Else
                    tcMain.SelectedTab = tpManuf
                    g_bDisableAnnotationButton = True
                End If
            Case ViewTab.StartUp
                g_bDisableAnnotationButton = False
                ShowStartupPage()
        End Select

    End Sub

    Private Sub tsbOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpen.Click
        mnuFileOpen.PerformClick()
    End Sub

    ''' <summary>
    ''' Routes through the menu so AlwaysOnTopClicked runs once, then mirrors the menu's Checked
    ''' state onto the button.
    ''' </summary>
    Private Sub tsbTopMost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbTopMost.Click
        mnuToolsAlwaysOnTop.PerformClick()
        tsbTopMost.Checked = mnuToolsAlwaysOnTop.Checked
    End Sub

    Private Sub tsbFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbFind.Click
        mnuToolsFind.PerformClick()
        tsbFind.Checked = mnuToolsFind.Checked
    End Sub

    ''' <summary>
    ''' The order matters: SetToobarButtons runs while m_strFilename still holds the closed file.
    ''' The name and both URLs are cleared only afterwards, leaving the control ready for the next
    ''' OpenFile.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click

        'close doc
        tvFilePreview.CloseDoc()
        'generate start up page
        GenerateStartupPage()

        SetToobarButtons(False)

        'show no file being viewed in title part for standalone
        RaiseEvent NewTitle("")

        wbStartUp.Visible = True
        btnCopy.Visible = False

        m_strFilename = ""
        m_strGUID_URL = ""
        m_strManuf_URL = ""

    End Sub

    Private Sub tsCFClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCFClose.Click
        Me.pnlFindToolBar.Visible = False
        mnuToolsFind.Checked = False
        tsbFind.Checked = False
    End Sub

    ''' <summary>
    ''' Selects by position, so which page appears depends on the tabs OpenFile has left in tcMain.
    ''' </summary>
    Private Sub tsbClause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClause.Click
        tcMain.SelectTab(0)
    End Sub

    Private Sub tsbGuidance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGuidance.Click
        tcMain.SelectTab(1)
    End Sub

    Private Sub tsbManuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbManuf.Click
        tcMain.SelectTab(2)
    End Sub

    Private Sub tsbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click
        mnuFileClose.PerformClick()
    End Sub

    Private Sub tsbCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCopy.Click
        btnCopy.PerformClick()
    End Sub

    ''' <summary>
    ''' The Click event's arguments are cast to MouseEventArgs. A right-click first selects the node
    ''' under the pointer so the context menu acts on it. The view-in-parent item appears only for
    ''' the four clause, construction, system and product node types.
    ''' </summary>
    Private Sub tvFilePreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvFilePreview.Click
        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Right Then
            Dim nd As TreeNode = Me.tvFilePreview.HitTest(CType(e, MouseEventArgs).Location).Node

            If Not nd Is Nothing Then
                'need to select the node before popping the context menu
                tvFilePreview.SelectedNode = nd

                If nd.Tag Is Nothing = False Then
                    Dim objAnnTag As clsNodeTag = nd.Tag
                    Select Case objAnnTag.NodeType
                        Case clsNodeTag.NodeTypes.SpecClause
                            'display view in parent doc menu item
                            cms_treeView.Items("tsmi_ViewInParentDoc").Visible = True
                        Case clsNodeTag.NodeTypes.SchedConstruction
                            'display view in parent doc menu item
                            cms_treeView.Items("tsmi_ViewInParentDoc").Visible = True
                        Case clsNodeTag.NodeTypes.CreateSystem
                            'display view in parent doc menu item
                            cms_treeView.Items("tsmi_ViewInParentDoc").Visible = True
                        Case clsNodeTag.NodeTypes.CreateProduct
                            'display view in parent doc menu item
                            cms_treeView.Items("tsmi_ViewInParentDoc").Visible = True
                        Case Else
                            'hide view in parent doc menu item
                            cms_treeView.Items("tsmi_ViewInParentDoc").Visible = False
                    End Select

                End If
            End If
        End If
    End Sub

#Region "Node To Annotate Selected"
    ''' <summary>
    ''' Only a leaf node of a spec clause, schedule construction or preliminaries clause triggers a
    ''' copy. Double-click, Enter and Ctrl+C all arrive here.
    ''' </summary>
    Private Sub NodeToAnnotateSelected()
        If tvFilePreview.SelectedNode Is Nothing = False Then
            Dim objTag As clsNodeTag = tvFilePreview.SelectedNode.Tag
            'create annotation
            If tvFilePreview.SelectedNode.Nodes.Count = 0 Then
                Select Case objTag.NodeType
                    Case clsNodeTag.NodeTypes.SpecClause, clsNodeTag.NodeTypes.SchedConstruction, clsNodeTag.NodeTypes.SchedPrelimClause
                        Call CopyToClipboard()
                End Select
            End If
        End If
    End Sub

    Private Sub tvFilePreview_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvFilePreview.DoubleClick
        NodeToAnnotateSelected()
    End Sub

    Private Sub tvFilePreview_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvFilePreview.KeyDown
        If tvFilePreview.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Enter Then
            NodeToAnnotateSelected()
        ElseIf e.Control = True Then
            If e.KeyCode = Keys.C Then
                NodeToAnnotateSelected()
            End If
        End If
    End Sub

#End Region

#Region "Add User Generated Annotations"

    ''' <summary>
    ''' The export dialog receives the live tree and file name. Top-most is dropped before
    ''' ShowDialog and restored afterwards, as for the options dialog.
    ''' </summary>
    Private Sub ExportAs()
        OpenDiologTopmostCheck()

        Dim exDiag As New frmExport(tvFilePreview, m_strFilename)

        exDiag.ShowDialog()
        'Cancel or Ok 
        If exDiag.DialogResult = Windows.Forms.DialogResult.Cancel Or DialogResult.OK Or DialogResult.Abort Then
            'now restart the topmost
            CloseDiologTopmostCheck()
        End If

    End Sub

#End Region

    Private Sub mnuToolsAnnoReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsAnnoReport.Click

    End Sub

    ''' <summary>
    ''' Routes through the exit menu item, which closes the parent form.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        mnuFileExit.PerformClick()
    End Sub

    Private Sub tsReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReport.Click
        mnuToolsAnnoReport.PerformClick()
    End Sub

    ''' <summary>
    ''' Menu items click the matching toolbar buttons, so each action has a single handler.
    ''' </summary>
    Private Sub mnuFileExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExport.Click
        tsbExport.PerformClick()
    End Sub

    Private Sub mnuToolsClause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsClause.Click
        tsbClause.PerformClick()
    End Sub

    ''' <summary>
    ''' Goes through tsbGuidance, which selects the tab at position 1.
    ''' </summary>
    Private Sub mnuToolsGuidance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsGuidance.Click
        tsbGuidance.PerformClick()
    End Sub

    Private Sub mnuToolsManuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsManuf.Click
        tsbManuf.PerformClick()
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        ViewHelp()
    End Sub

#End Region

End Class
