' Hosts the cost tracking user control. Menu, toolbar and context-menu clicks go to a
' SpreadSheetManager, which drives the spreadsheet browser, and a StartUpManager, which drives the
' welcome browser. The control raises ChangeTitleBar and CloseApplication so the hosting form can
' react. Setting RunMode builds both managers, and most handlers call m_objSpreadSheetManager
' without a null check, so RunMode must be set before any command runs. A new spreadsheet is built
' in memory from a blank template, a CSV file, a schedule of work or a specification, written to
' disk and then reopened through OpenSpreadSheet, which also refreshes the recent-files list.
' Window bounds, the maximised flag and the recent-file limit are kept through the shared key
' helpers.
Imports TalnoVel.CostTrackingSpreadSheet
Imports SchedData
Imports System.IO
Imports System.Xml
Imports System.Text
Imports SpecData2
Imports QuadeLix
Imports NBSCTShared

Public Class ucMain

#Region "Constants"

    ''' <summary>
    ''' Key under which the recent-files entries and their MRUTotal limit are stored; GetMRU and
    ''' AddItemToMRU both read the limit from here.
    ''' </summary>
    Private Const CONST_REG_MRUKEY As String = "MRU"
    ''' <summary>
    ''' Key holding the Left, Top, Width, Height and IsMaximised values that the FormStartUp
    ''' properties read and the PersistWindowPosition overloads write.
    ''' </summary>
    Private Const CONST_REG_SIZEKEY As String = "Sizes"

    ''' <summary>
    ''' Passed as the value type to every SetKeyValue call in this control, so all stored numbers go
    ''' in as strings and are read back with Integer.TryParse.
    ''' </summary>
    Private Const REG_SZ As Long = 1 ' Unicode nul terminated string

    ''' <summary>
    ''' Stored as Base64 text; GetSpecDataPwd decodes it before it is handed to OpenSpecification.
    ''' </summary>
    Private Const SPECDATA_PWD As String = ""

#End Region

#Region "Private Storage"
    ''' <summary>
    ''' Id of the item under the cursor when a context menu was opened. The remove handler and the
    ''' specification move, edit and delete handlers read it. It is cleared after a remove, or when
    ''' the schedule menu closes without an item being clicked.
    ''' </summary>
    Private m_strContextItemId As String
    ''' <summary>
    ''' Item type captured together with m_strContextItemId, so that cms_Remove asks the manager to
    ''' remove the right kind of row.
    ''' </summary>
    Private m_enmContextItemType As PublicModule.SchedulerPriceableItemType
    ''' <summary>
    ''' True while an exit or a forced close is in progress. It makes CloseSpreadSheet return
    ''' straight after a successful close, without rebuilding the managers or resetting the UI for a
    ''' control that is about to go away.
    ''' </summary>
    Private m_boolExiting As Boolean = False
    ''' <summary>
    ''' Set only by the Check for Updates menu. When the version check completes, the info page is
    ''' then also opened in the browser, and the flag is reset once it has been used.
    ''' </summary>
    Private m_boolCheckUpdates As Boolean = False

    ''' <summary>
    ''' Backing field for RunMode. It decides which buttons EnableApplicationSpecificButtons shows
    ''' and which start page the welcome browser gets.
    ''' </summary>
    Private m_enumRunMode As CTRunMode

    ''' <summary>
    ''' Owner window for every dialog shown with ShowDialog(Me.ParentWindow). It is also passed to
    ''' the spreadsheet manager when a file is opened.
    ''' </summary>
    Private m_objParentWin As IWin32Window
#End Region

#Region "Form Start Up Position"

    ''' <summary>
    ''' Reads the saved Left and Top. A missing or non-numeric value is rewritten in storage as 0,
    ''' and that coordinate comes back as 0. An exception before the assignments leaves the result
    ''' at (0,0).
    ''' </summary>
    Public ReadOnly Property FormStartUpPosition() As Point
        Get
            FormStartUpPosition = New Point(0, 0)

            Dim [sTop] As Integer = 0
            Dim sLeft As Integer = 0

            Try

                ' TryParse leaves sLeft at 0 when it fails, so a bad stored value still gives a
                ' usable coordinate while the stored value is reset for next time.
                If Not Integer.TryParse(NBSCTShared.GetKeyValue(CONST_REG_SIZEKEY, "Left", False), sLeft) Then
                    NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Left", 0, REG_SZ)
                End If
                If Not Integer.TryParse(NBSCTShared.GetKeyValue(CONST_REG_SIZEKEY, "Top", False), [sTop]) Then
                    NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Top", 0, REG_SZ)
                End If
                ' Inside the getter the property name acts as the local return value, so setting
                ' its X and Y fields changes the Point that is returned.
                FormStartUpPosition.X = sLeft
                FormStartUpPosition.Y = [sTop]

            Catch ex As Exception
            End Try


        End Get
    End Property

    ''' <summary>
    ''' Uses the same scheme as FormStartUpPosition but returns the size as a Point with X = width
    ''' and Y = height. For example, a stored Width of 1024 and a Height of "abc" give (1024, 0),
    ''' and Height is rewritten as 0.
    ''' </summary>
    Public ReadOnly Property FormStartUpSize() As Point
        Get
            FormStartUpSize = New Point(0, 0)

            Dim sHeight As Integer = 0
            Dim sWidth As Integer = 0

            Try

                If Not Integer.TryParse(NBSCTShared.GetKeyValue(CONST_REG_SIZEKEY, "Width", False), sWidth) Then
                    NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Width", 0, REG_SZ)
                End If
                If Not Integer.TryParse(NBSCTShared.GetKeyValue(CONST_REG_SIZEKEY, "Height", False), sHeight) Then
                    NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Height", 0, REG_SZ)
                End If
                FormStartUpSize.X = sWidth
                FormStartUpSize.Y = sHeight


            Catch ex As Exception
            End Try


        End Get
    End Property

    ''' <summary>
    ''' Only a stored value of exactly 1 means maximised. A value of 0 or 2 gives False, and so does
    ''' an unparsable value, which is also rewritten as 0. Any exception falls back to False as
    ''' well.
    ''' </summary>
    Public ReadOnly Property FormStartUpIsMaximised() As Boolean
        Get
            FormStartUpIsMaximised = False
            Dim sIsMaximised As Integer = 0
            Try

                If Not Integer.TryParse(NBSCTShared.GetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", False), sIsMaximised) Then
                    NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", 0, REG_SZ)
                End If

                If sIsMaximised = 1 Then
                    FormStartUpIsMaximised = True
                Else
                    FormStartUpIsMaximised = False
                End If

            Catch ex As Exception
                'default to not maximised
            End Try
        End Get
    End Property
#End Region

#Region "Control Properties"
    ''' <summary>
    ''' Setting the run mode also initialises resources and recreates both UI managers through
    ''' InitUIManagerClasses. It must therefore be set before any spreadsheet command runs, and
    ''' setting it again replaces the existing manager objects along with any document they held.
    ''' </summary>
    <System.ComponentModel.DefaultValue(CTRunMode.NOT_SET)> _
    Public Property RunMode() As CTRunMode
        Get
            RunMode = m_enumRunMode
        End Get
        Set(ByVal value As CTRunMode)
            m_enumRunMode = value
            ' Initialise the environment
            modMakeResource.InitResources()
            InitUIManagerClasses()
        End Set
    End Property

    ''' <summary>
    ''' Owner handle used for modal dialogs. It may be left unset, in which case ShowDialog receives
    ''' Nothing.
    ''' </summary>
    Public Property ParentWindow() As IWin32Window
        Get
            ParentWindow = m_objParentWin
        End Get
        Set(ByVal value As IWin32Window)
            m_objParentWin = value
        End Set
    End Property

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Carries the complete title text, for example a file name, " - " and the application title.
    ''' It is raised when a file is opened, saved under a new name, created in memory or closed.
    ''' </summary>
    Public Event ChangeTitleBar(ByVal strText As String)
    ''' <summary>
    ''' Raised only from File &gt; Exit, and only after the open spreadsheet has closed without the
    ''' user cancelling.
    ''' </summary>
    Public Event CloseApplication()
#Region "Menu"
#Region "File"
    Private Sub tsm_File_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File.DropDownOpening

    End Sub

    Private Sub tsm_File_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_New.Click
        NewSpreadSheet()
    End Sub

    Private Sub tsm_File_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_Open.Click
        OpenSpreadSheet()
    End Sub

    Private Sub tsm_File_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_Close.Click
        CloseSpreadSheet()
    End Sub

    Private Sub tsm_File_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_Save.Click
        SaveSpreadSheet()
    End Sub

    Private Sub tsm_File_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_SaveAs.Click
        DoSaveAs()
    End Sub

    ''' <summary>
    ''' Asks for a target file and forces the configured extension onto it. The chosen folder is
    ''' remembered as the next start folder, the open spreadsheet is written there, and the path is
    ''' added to the recent list and shown in the title. Cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub DoSaveAs()
        With Me.SaveFileDialog1
            .DefaultExt = ""
            .Filter = "Cost Tracking Spreadsheets (*." & My.Settings.NBSCT_FILE_EXTENSION & ")|*." & My.Settings.NBSCT_FILE_EXTENSION
            .InitialDirectory = NBSCTShared.StartUpFilePath
            If .ShowDialog(Me.ParentWindow) = Windows.Forms.DialogResult.OK Then
                'create new filename if required
                Dim sFileName As String = Me.SaveFileDialog1.FileName
                ' With extension E, choosing "C:\Jobs\Tender" saves "C:\Jobs\Tender.E", while
                ' "C:\Jobs\Tender.E" is kept unchanged.
                If Not sFileName.EndsWith("." & My.Settings.NBSCT_FILE_EXTENSION) Then
                    sFileName = sFileName & "." & My.Settings.NBSCT_FILE_EXTENSION
                End If
                ' Stored before the write, so the next open, save or export dialog starts in this
                ' folder.
                NBSCTShared.StartUpFilePath = New FileInfo(sFileName).Directory.FullName
                m_objSpreadSheetManager.SaveOpenSpreadSheetToDisk(sFileName)
                AddItemToMRU(sFileName)
                RaiseEvent ChangeTitleBar(New System.IO.FileInfo(sFileName).Name & " - " & My.Settings.NBSCT_APPLICATION_TITLE)
            End If
        End With
    End Sub

    Private Sub tsm_File_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_Print.Click
        Me.PrintSpreadSheet()
    End Sub

    Private Sub tsm_File_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_Export.Click
        Me.ExportSpreadSheet()
    End Sub

    Private Sub tsm_File_SendTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_SendTo.Click
        SendSpreadsheet()
    End Sub


    ''' <summary>
    ''' Shared click handler for the recent-file entries added at run time; each entry's text is the
    ''' full file path. The open document is closed first with cancel allowed, and a cancelled close
    ''' keeps the current document and ignores the click.
    ''' </summary>
    Private Sub tsm_Recently_Used_Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_objSpreadSheetManager Is Nothing Then
            ' do nothing
        ElseIf m_objSpreadSheetManager.CloseSpreadSheet(False) = False Then
            ' user cancelled after save dialog, do nothing
            Exit Sub
        End If
        ' item selected
        Dim mnu As ToolStripItem = TryCast(sender, ToolStripItem)
        ' Ignores a sender that is not a ToolStripItem, since its text is needed as the path to
        ' open.
        If mnu IsNot Nothing Then
            'open selected file
            Me.OpenSpreadSheet(mnu.Text)
        End If
    End Sub

    ''' <summary>
    ''' Sets m_boolExiting so that CloseSpreadSheet returns without rebuilding the managers. The
    ''' flag is cleared again afterwards, so a cancelled exit leaves the control fully usable.
    ''' Settings are saved whether or not the exit went ahead.
    ''' </summary>
    Private Sub tsm_File_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File_Exit.Click
        m_boolExiting = True
        Dim boolClose As Boolean = Me.CloseSpreadSheet()
        If boolClose = True Then
            RaiseEvent CloseApplication()
        End If
        m_boolExiting = False
        My.Settings.Save()
    End Sub

#End Region

#Region "Edit"

#Region "Right click menu"
    Private Sub tsm_Edit_Cut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_Cut.Click
        Me.m_objSpreadSheetManager.CutText()
    End Sub

    Private Sub tsm_Edit_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_Copy.Click
        Me.m_objSpreadSheetManager.CopyText()
    End Sub

    Private Sub tsm_Edit_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_Paste.Click
        Me.m_objSpreadSheetManager.PasteText()
    End Sub

    Private Sub tsm_Edit_RemoveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_RemoveItem.Click
        ' The Edit menu remove always passes the Construction type and no id. The context-menu
        ' remove instead passes the type and id captured on the right click.
        Me.m_objSpreadSheetManager.RemoveItem(PublicModule.SchedulerPriceableItemType.Construction, Nothing)
    End Sub

    Private Sub tsm_Edit_RemovePP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_RemovePP.Click
        Me.m_objSpreadSheetManager.RemoveCurrentProgressPeriod()
    End Sub

    Private Sub tsm_Edit_InsInstrItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_InsInstrItem.Click
        Me.m_objSpreadSheetManager.OFS_AddVariation()
    End Sub

    Private Sub tsm_Edit_InsertProgPer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_InsertProgPer.Click
        Me.m_objSpreadSheetManager.OFS_AddProgressPeriod()
    End Sub

    Private Sub tsm_Edit_InsertAddPay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Edit_InsertAddPay.Click
        Me.m_objSpreadSheetManager.OFS_AddAdditionalPayment()
    End Sub
#End Region

#End Region

#Region "Tools"

    ''' <summary>
    ''' For a specification spreadsheet, the product to launch is chosen from the file type at the
    ''' original location; a type matching none of the three cases launches nothing. Any other
    ''' spreadsheet opens its original schedule in the scheduler.
    ''' </summary>
    Private Sub tsm_Tools_ViewSched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_ViewSched.Click
        If m_objSpreadSheetManager.isSpecifierSpreadSheet Then
            Select Case modCommon.GetSpecType(m_objSpreadSheetManager.OriginalScheduleLocation)
                Case modCommon.SpecFileTypes.BUILDING_SPEC
                    LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXBuilding, m_objSpreadSheetManager.OriginalScheduleLocation)
                Case modCommon.SpecFileTypes.ES_SPEC
                    LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXEngServices, m_objSpreadSheetManager.OriginalScheduleLocation)
                Case modCommon.SpecFileTypes.LAND_SPEC
                    LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXLandscape, m_objSpreadSheetManager.OriginalScheduleLocation)
            End Select
        Else
            LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXScheduler, m_objSpreadSheetManager.OriginalScheduleLocation)
        End If

    End Sub

    Private Sub tsm_Tools_CompareTenderSums_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_CompareTenderSums.Click
        LaunchCompareTenderSums()
    End Sub

    ''' <summary>
    ''' Each launcher handler is wired to both a menu item and a toolbar button, and starts its
    ''' application with no file.
    ''' </summary>
    Private Sub tsm_Tools_LaunchQUAVOVEX_Sched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_LaunchQUAVOVEX_Sched.Click, tsb_LaunchQUAVOVEXSched.Click
        LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXScheduler)
    End Sub

    Private Sub tsm_Tools_LaunchQUAVOVEX_CA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_LaunchQUAVOVEX_CA.Click, tsb_LaunchNBSCA.Click
        LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXContractAdministrator)
    End Sub

    Private Sub tsm_Tools_LaunchQUAVOVEX_Persp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_LaunchQUAVOVEX_Persp.Click, tsb_LaunchQUAVOVEXPersp.Click
        LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXPerspective)
    End Sub

    Private Sub tsm_Tools_LaunchQUAVOVEX_Building_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_LaunchQUAVOVEX_Building.Click, tsb_LaunchQUAVOVEXBuilding.Click
        LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXBuilding)
    End Sub

    Private Sub tsm_Tools_LaunchQUAVOVEX_ES_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_LaunchQUAVOVEX_ES.Click, tsb_LaunchNBSES.Click
        LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXEngServices)
    End Sub

    Private Sub tsm_Tools_LaunchQUAVOVEX_Landscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Tools_LaunchQUAVOVEX_Land.Click, tsb_LaunchQUAVOVEXLand.Click
        LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXLandscape)
    End Sub
#End Region

#Region "Help"

#End Region

#End Region

#Region "Toolbar"
    Private Sub tsb_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_New.Click
        Me.NewSpreadSheet()
    End Sub
    ''' <summary>
    ''' Unlike tsb_New, this builds an unsaved spreadsheet from the wizard's item list. It does not
    ''' close the current document or check the licence first.
    ''' </summary>
    Private Sub tsb_CreateNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_CreateNew.Click
        Me.CreateNewSpreadsheet()
    End Sub

    Private Sub tsb_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Open.Click
        Me.OpenSpreadSheet()
    End Sub

    Private Sub tsb_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Save.Click
        Me.SaveSpreadSheet()
    End Sub

    Private Sub tsb_SendTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_SendTo.Click
        SendSpreadsheet()
    End Sub

    Private Sub tsb_print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_print.Click
        Me.PrintSpreadSheet()
    End Sub

    Private Sub tsb_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Export.Click
        Me.ExportSpreadSheet()
    End Sub

#End Region

#Region "ContextMenuStrip"

    Private Sub cms_Cut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cms_Cut.Click
        Me.m_objSpreadSheetManager.CutText()
    End Sub

    Private Sub cms_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cms_Copy.Click
        Me.m_objSpreadSheetManager.CopyText()
    End Sub

    Private Sub cms_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cms_Paste.Click
        Me.m_objSpreadSheetManager.PasteText()
    End Sub

    ''' <summary>
    ''' Uses the id and type captured in HandleRightMouseClick. The id is then cleared so a later
    ''' click cannot act on a stale item.
    ''' </summary>
    Private Sub cms_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cms_Remove.Click
        Me.m_objSpreadSheetManager.RemoveItem(m_enmContextItemType, m_strContextItemId)
        m_strContextItemId = Nothing
    End Sub

    Private Sub cms_RemovePP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cms_RemovePP.Click
        Me.m_objSpreadSheetManager.RemoveCurrentProgressPeriod()
    End Sub

    ''' <summary>
    ''' Keeps the captured id when the menu closed because an item was clicked, so that item's
    ''' handler can still use it. Any other close reason, such as Escape or clicking away, discards
    ''' it.
    ''' </summary>
    Private Sub ContextMenuStrip1_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles cmsSched.Closed
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            m_strContextItemId = Nothing
        End If
    End Sub

#End Region

#End Region
    ''' <summary>
    ''' EnableDocumentDependantButtons(False) runs here, before RunMode has created the managers.
    ''' This is possible because its False path never touches m_objSpreadSheetManager.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        EnableDocumentDependantButtons(False)

    End Sub

    Private Sub ucMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

#Region "Interface Helpers"
    ''' <summary>
    ''' Replaced on every InitUIManagerClasses call. Being declared WithEvents, its NewSpreadSheet,
    ''' OpenSpreadSheet and DocumentComplete events reach the handlers below.
    ''' </summary>
    Private WithEvents m_objStartUpManager As StartUpManager
    ''' <summary>
    ''' Owns the document shown in wbSpreadSheet. It is recreated after every non-exit close, so the
    ''' handlers below always refer to the current instance.
    ''' </summary>
    Private WithEvents m_objSpreadSheetManager As SpreadSheetManager
    ''' <summary>
    ''' Assigned again for each update check. The WithEvents field unhooks the old instance and
    ''' hooks the new one's GetVersionsCompleted.
    ''' </summary>
    Private WithEvents m_objOnlineUpdates As clsQUAVOVEXOnlineUpdates
    ''' <summary>
    ''' Runs when the welcome page finishes loading. It adjusts buttons for the run mode and
    ''' switches to the perspective start page in that mode. It then pushes the recent-file list
    ''' into the page and into the File &gt; Recent Files submenu, and starts an online update check
    ''' whose result arrives in m_objOnlineUpdates_GetVersionsCompleted.
    ''' </summary>
    Private Sub m_objStartUpManager_DocumentComplete() Handles m_objStartUpManager.DocumentComplete
        Dim objMRU As ArrayList
        Dim objItem As String
        Dim strItem As String
        Dim objMRUCollection As ToolStripItemCollection

        EnableApplicationSpecificButtons()
        Select Case Me.RunMode
            Case NBSCTShared.CTRunMode.QUAVOVEXPerspective
                m_objStartUpManager.SetPerspectiveStartPage()
            Case NBSCTShared.CTRunMode.CostTracking
                ' do nothing, startup page fine
        End Select

        ' populate MRU
        objMRU = GetMRU()
        m_objStartUpManager.PopulateMRUList(objMRU)
        'check MRU has something in it, if so -> enable the mnu
        If objMRU.Count > 0 Then
            tsm_File_RecentFiles.Enabled = True
            strItem = Nothing
            objMRUCollection = tsm_File_RecentFiles.DropDownItems
            ' Cleared first so that repeated page loads do not duplicate entries. Each entry gets
            ' tsm_Recently_Used_Item_Click as its handler.
            objMRUCollection.Clear()
            For Each objItem In objMRU
                strItem = objItem
                objMRUCollection.Add(strItem, Nothing, AddressOf tsm_Recently_Used_Item_Click)
            Next
            objMRUCollection = Nothing
        Else
            tsm_File_RecentFiles.Enabled = False
        End If

        ' Assigning to the WithEvents field is what hooks GetVersionsCompleted for this instance.
        m_objOnlineUpdates = New clsQUAVOVEXOnlineUpdates(True, "CostTracking", "")

    End Sub

    Private Sub m_objStartUpManager_NewSpreadSheet() Handles m_objStartUpManager.NewSpreadSheet
        Me.NewSpreadSheet()
    End Sub

    ''' <summary>
    ''' An empty name coming from the start page means browse for a file; otherwise the given path
    ''' is opened directly.
    ''' </summary>
    Private Sub m_objStartUpManager_OpenSpreadSheet(ByVal strFileName As String) Handles m_objStartUpManager.OpenSpreadSheet
        If String.IsNullOrEmpty(strFileName) Then
            Me.OpenSpreadSheet()
        Else
            Me.OpenSpreadSheet(strFileName)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the Edit menu and context menu cut, copy and paste items in step with the manager's
    ''' current selection.
    ''' </summary>
    Private Sub m_objSpreadSheetManager_EnableCutCopyPasteMenuItem(ByVal boolEnableCut As Boolean, ByVal boolEnableCopy As Boolean, ByVal boolEnablePaste As Boolean) Handles m_objSpreadSheetManager.EnableCutCopyPasteMenuItem
        tsm_Edit_Cut.Enabled = boolEnableCut
        tsm_Edit_Copy.Enabled = boolEnableCopy
        tsm_Edit_Paste.Enabled = boolEnablePaste
        cms_Cut.Enabled = boolEnableCut
        cms_Copy.Enabled = boolEnableCopy
        cms_Paste.Enabled = boolEnablePaste
    End Sub

    ''' <summary>
    ''' An empty title disables the item and restores the generic caption. A title such as "Roof"
    ''' gives the enabled caption Remove 'Roof'.
    ''' </summary>
    Private Sub m_objSpreadSheetManager_EnableRemoveMenuItem(ByVal strItemTitle As String) Handles m_objSpreadSheetManager.EnableRemoveMenuItem
        With tsm_Edit_RemoveItem
            If String.IsNullOrEmpty(strItemTitle) Then
                .Enabled = False
                .Text = "Remove item"
            Else
                .Enabled = True
                .Text = "Remove '" & strItemTitle & "'"
            End If
        End With
    End Sub

    ''' <summary>
    ''' Works the same way as the remove item above, but for the current progress period. An empty
    ''' title disables the entry and restores its generic caption.
    ''' </summary>
    Private Sub m_objSpreadSheetManager_EnableRemovePPMenu(ByVal strPPTitle As String) Handles m_objSpreadSheetManager.EnableRemovePPMenu
        With tsm_Edit_RemovePP
            If String.IsNullOrEmpty(strPPTitle) Then
                .Enabled = False
                .Text = "Remove progress period"
            Else
                .Enabled = True
                .Text = "Remove '" & strPPTitle & "'"
            End If
        End With
    End Sub

    ''' <summary>
    ''' The caption follows whether the open sheet came from a specification, which matches the
    ''' application tsm_Tools_ViewSched_Click will launch.
    ''' </summary>
    Private Sub m_objSpreadSheetManager_EnableViewScheduleMenuItem(ByVal boolEnable As Boolean) Handles m_objSpreadSheetManager.EnableViewScheduleMenuItem
        If m_objSpreadSheetManager.isSpecifierSpreadSheet Then
            tsm_Tools_ViewSched.Text = "Launch Specification"
        Else
            tsm_Tools_ViewSched.Text = "Launch Schedule Of Work"
        End If
        tsm_Tools_ViewSched.Enabled = boolEnable
    End Sub

    ''' <summary>
    ''' Builds and shows a context menu for the right-clicked cell. With no item title, a PPCount of
    ''' -1 shows no menu, and a specification sheet with no progress periods gets cmsSpec instead.
    ''' With a title, the remove caption depends on the item type, and a construction row in a
    ''' specification sheet with no progress periods also gets cmsSpec. Otherwise cmsSched is shown
    ''' with only the applicable remove entries visible.
    ''' </summary>
    Private Sub m_objSpreadSheetManager_HandleRightMouseClick(ByVal enmItemType As PublicModule.SchedulerPriceableItemType, ByVal strId As String, ByVal strTitle As String, ByVal strPPTitle As String, ByVal location As System.Drawing.Point, ByVal bIsSpecificationSpreadsheet As Boolean) Handles m_objSpreadSheetManager.HandleRightMouseClick
        ' Set the values of local variables and show the context menu

        'increment position slightly so that the cursos is not *direct* in the way of selection of the first item.
        location.Y = location.Y + 150

        ' Stored before any early exit, so the cmsSpec handlers also see the clicked item's id.
        m_strContextItemId = strId
        m_enmContextItemType = enmItemType

        ' Hidden by default and shown only once a remove entry becomes visible.
        sepRightClick.Visible = False

        With cmsSched.Items.Item("cms_Remove")
            ' remove this item
            If String.IsNullOrEmpty(strTitle) Then
                .Enabled = False
                .Visible = False

                ' A PPCount of -1 ends here with no menu shown. Any other count is checked for the
                ' specification case and otherwise continues to the progress period entry.
                Select Case m_objSpreadSheetManager.PPCount

                    Case -1
                        Exit Sub

                    Case Else
                        If bIsSpecificationSpreadsheet And m_objSpreadSheetManager.PPCount = 0 Then
                            cmsSpec.Show(wbSpreadSheet.PointToScreen(location))
                            Exit Sub
                            ' leave this as is until CA can expose a few more things for this feature.
                        End If
                End Select
            Else
                ' special case for Contract Administrator Specifications
                sepRightClick.Visible = True

                ' An item type outside these three cases leaves the remove entry with whatever
                ' caption, enabled state and visibility it had before.
                Select Case enmItemType
                    Case PublicModule.SchedulerPriceableItemType.Construction
                        'through spec changes this will be possible, for now leave as is.
                        If bIsSpecificationSpreadsheet And m_objSpreadSheetManager.PPCount = 0 Then
                            cmsSpec.Show(wbSpreadSheet.PointToScreen(location))
                            Exit Sub
                        End If
                        ' TrimEnd drops trailing spaces, so a title of "Walls   " gives the
                        ' caption Remove Construction 'Walls'.
                        .Text = "Remove Construction '" & strTitle.TrimEnd & "'"
                        .Enabled = True
                        .Visible = True

                    Case PublicModule.SchedulerPriceableItemType.Variation
                        .Text = "Remove Instruction Item '" & strTitle.TrimEnd & "'"
                        .Enabled = True
                        .Visible = True

                    Case PublicModule.SchedulerPriceableItemType.AdditionalPayment
                        .Text = "Remove Additional Payment '" & strTitle.TrimEnd & "'"
                        .Enabled = True
                        .Visible = True

                End Select
            End If
        End With

        ' The progress period entry is set up independently of the item entry. Both can be
        ' visible, or only one of them.
        With cmsSched.Items.Item("cms_RemovePP")
            ' remove this pp
            If String.IsNullOrEmpty(strPPTitle) Then
                .Enabled = False
                .Visible = False

            Else
                sepRightClick.Visible = True
                .Text = "Remove progress period '" & strPPTitle.TrimEnd & "'"
                .Enabled = True
                .Visible = True
            End If
        End With
        ' Shown at the offset location, converted to screen coordinates of the spreadsheet
        ' browser.
        cmsSched.Show(wbSpreadSheet.PointToScreen(location))
    End Sub

#Region "Specification Only Code"

    ''' <summary>
    ''' These specification menu handlers act on the id captured at the right click. Only
    ''' AddContractItem needs no id.
    ''' </summary>
    Private Sub MoveContractItemUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiMoveUp.Click
        m_objSpreadSheetManager.OFS_MoveContractItemUp(Me.m_strContextItemId)
    End Sub
    Private Sub MoveContractItemDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiMoveDown.Click
        m_objSpreadSheetManager.OFS_MoveContractItemDown(Me.m_strContextItemId)
    End Sub
    Private Sub RemoveContractItem(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiDelete.Click
        m_objSpreadSheetManager.OFS_DeleteContractItem(Me.m_strContextItemId)
    End Sub
    Private Sub AddContractItem(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiAddContractItem.Click
        m_objSpreadSheetManager.OFS_AddContractItem()
    End Sub

    Private Sub EditContractItem(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiEditItem.Click
        m_objSpreadSheetManager.OFS_RenameConstructionItem(Me.m_strContextItemId)
    End Sub
#End Region


    ''' <summary>
    ''' Any exception from the launch is ignored here.
    ''' </summary>
    Private Sub m_objSpreadSheetManager_ViewScheduleOfWork(ByVal strFileLocation As String) Handles m_objSpreadSheetManager.ViewScheduleOfWork
        Try
            LaunchExternalApp(QUAVOVEXExternalApps.QUAVOVEXScheduler, strFileLocation)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Insert progress period is always enabled here. Only instruction items and additional
    ''' payments follow boolEnable.
    ''' </summary>
    Private Sub m_objSpreadSheetManager_EnableInsertMenuItems(ByVal boolEnable As Boolean) Handles m_objSpreadSheetManager.EnableInsertMenuItems
        tsm_Edit_InsertProgPer.Enabled = True
        If boolEnable Then
            tsm_Edit_InsertAddPay.Enabled = True
            tsm_Edit_InsInstrItem.Enabled = True
        Else
            tsm_Edit_InsertAddPay.Enabled = False
            tsm_Edit_InsInstrItem.Enabled = False
        End If
    End Sub

    Private Sub m_objSpreadSheetManager_EnableSaveItems(ByVal boolEnable As Boolean) Handles m_objSpreadSheetManager.EnableSaveItems
        Me.EnableSaveItems(boolEnable)
    End Sub

    ''' <summary>
    ''' Reads the stored recent-file limit, defaulting to 8 and storing that when the value is
    ''' missing or unparsable. The limit is then passed to ReturnMRUCollection along with the MRU
    ''' key.
    ''' </summary>
    Private Function GetMRU() As ArrayList
        Dim sMaxSize As Integer = 0


        If Not Integer.TryParse(NBSCTShared.GetKeyValue(CONST_REG_MRUKEY, "MRUTotal", False), sMaxSize) Then
            'set defaultVal
            sMaxSize = 8
            NBSCTShared.SetKeyValue(CONST_REG_MRUKEY, "MRUTotal", sMaxSize, REG_SZ)
        End If
        Return NBSCTShared.ReturnMRUCollection(sMaxSize, CONST_REG_MRUKEY)
    End Function
    ''' <summary>
    ''' Uses the same limit handling and default of 8 as GetMRU, then hands the path and the limit
    ''' to the shared AddItemToMRU helper.
    ''' </summary>
    Private Sub AddItemToMRU(ByVal strFilePath As String)
        Dim strMax As String = NBSCTShared.GetKeyValue(CONST_REG_MRUKEY, "MRUTotal", False)
        Dim sMaxSize As Int16
        If Not Integer.TryParse(strMax, sMaxSize) Then
            sMaxSize = 8
            NBSCTShared.SetKeyValue(CONST_REG_MRUKEY, "MRUTotal", sMaxSize, REG_SZ)
        End If
        NBSCTShared.AddItemToMRU(strFilePath, sMaxSize, CONST_REG_MRUKEY)

    End Sub
    ''' <summary>
    ''' Creates a fresh StartUpManager on the welcome browser and a SpreadSheetManager on the
    ''' spreadsheet browser, replacing any previous ones. Resources are initialised first if they
    ''' are not set up yet, and then the start page manager is initialised. It is called from the
    ''' RunMode setter and after each non-exit close.
    ''' </summary>
    Private Sub InitUIManagerClasses()
        m_objStartUpManager = New StartUpManager(wbStartUp)

        'Init resources now if not already done
        Dim boolInitialized As Boolean = False
        If Not boolInitialized Then
            If modMakeResource.IsSetup = False Then
                modMakeResource.InitResources()
            End If
            boolInitialized = True
        End If
        If boolInitialized Then
            m_objStartUpManager.Init()
        End If
        ' get user preferences
        ' display inline toolbar ?
        mnuEditInlineToolbar.Checked = My.Settings.DISPLAY_INLINE_TOOLBAR
        ' Created last, after the inline toolbar check state has been read from the user settings.
        m_objSpreadSheetManager = New SpreadSheetManager(wbSpreadSheet)
    End Sub

#End Region

#Region "Spreadsheet"
    ''' <summary>
    ''' Closes the current document first, and the user may cancel. A licence is then required
    ''' before the create dialog runs. The chosen source selects the builder: blank, CSV, or a
    ''' schedule or specification file. Each builder writes the file, and the file is opened only
    ''' when the builder reports success.
    ''' </summary>
    Private Sub NewSpreadSheet()
        'check current document is saved
        If Me.CloseSpreadSheet() Then
            If QuadeLix.QUAVOVEXLicensingWrapper.CheckForLicence(True) = True Then
                'Show Form
                Dim objNewSS As New frmCreateNewSpreadsheet
                If objNewSS.ShowDialog(Me.ParentWindow) = Windows.Forms.DialogResult.OK Then

                    Dim strSpreadSheetFileName As String = ""
                    Dim strSpreadSheetTitle As String = ""
                    Dim strOriginalScheduleFileLocation As String = ""
                    Dim strCurrency As String = ""


                    ' Location "C:\Jobs" and name "Tender.E" give "C:\Jobs\Tender.E"; the builders
                    ' strip the extension to form the title.
                    strSpreadSheetFileName = objNewSS.NewSpreadSheetLocation & "\" & objNewSS.NewSpreadSheetName
                    strSpreadSheetTitle = objNewSS.NewSpreadSheetName
                    strOriginalScheduleFileLocation = objNewSS.ScheduleLocation
                    strCurrency = objNewSS.Currency
                    Dim sType As NBSCTShared.QUAVOVEXFileType = objNewSS.SelectedQUAVOVEXFileType


                    ' A blank request takes precedence over whatever file type is selected.
                    If objNewSS.CreateBlankDataBase = True Then

                        If CreateBlankSpreadSheet(strSpreadSheetTitle, strSpreadSheetFileName, Nothing, strCurrency) = True Then
                            Me.OpenSpreadSheet(strSpreadSheetFileName)
                        End If

                    ElseIf sType = NBSCTShared.QUAVOVEXFileType.WINCSV Then

                        If CreateSpreadSheetBasedOnCSV(strSpreadSheetTitle, strSpreadSheetFileName, strOriginalScheduleFileLocation, Nothing, strCurrency) = True Then
                            Me.OpenSpreadSheet(strSpreadSheetFileName)
                        End If

                    Else
                        'object also has - does it have a schedule on the disk ?, do you want to link it ?

                        If CreateSpreadSheet(strSpreadSheetTitle, strSpreadSheetFileName, sType, strOriginalScheduleFileLocation, Nothing, strCurrency) = True Then
                            Me.OpenSpreadSheet(strSpreadSheetFileName)
                        End If
                    End If
                Else
                    ' user cancelled do nothing
                End If

            Else
                Call MessageBox.Show("It is not possible to create a new Cost Tracking document " & ControlChars.CrLf _
                                     & "without a correctly licensed QUAVOVEX Product", "Cost Tracking", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the wizard and turns its list of item titles into an in-memory spreadsheet with an
    ''' empty FileName. That spreadsheet is loaded into the manager, and document and save buttons
    ''' are enabled. A load exception is ignored and leaves the buttons as they were.
    ''' </summary>
    Private Sub CreateNewSpreadsheet()
        Dim objItems As ArrayList
        Dim objNewSS As New frmCreateNew(False)
        If objNewSS.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'get Wizard created objects
            objItems = objNewSS.Items
            Dim objSpreadSheet As CostTrackingSpreadSheet
            ' Nothing here means the builder already showed its error message.
            objSpreadSheet = CreateSpreadSheetObjectFromList(objItems)
            If Not objSpreadSheet Is Nothing Then
                Try

                    m_objSpreadSheetManager.InitFromObject(objSpreadSheet)
                    RaiseEvent ChangeTitleBar("New Spreadsheet" & " - " & My.Settings.NBSCT_APPLICATION_TITLE)
                    EnableDocumentDependantButtons(True)
                    ' enable save button
                    EnableSaveItems(True)
                Catch ex As Exception

                End Try
            Else
                ' did not create, do nothing
            End If
        Else
            ' user cancelled wizard, do nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds a specifier spreadsheet with the Prelims ("00") and Provisional Sums ("PS") rows,
    ''' followed by the rows read from the CSV file, and saves it. A partial read still saves, after
    ''' a warning. An IOException shows a file-in-use message and leaves the function's default
    ''' result of False; any other error also returns False.
    ''' </summary>
    Private Function CreateSpreadSheetBasedOnCSV(ByVal strSpreadSheetTitle As String, _
                                                 ByVal strSpreadSheetFileName As String, _
                                                 ByVal strCSVFileLocation As String, _
                                                 Optional ByVal strCAJobLoc As String = "", _
                                                 Optional ByVal strCurrency As String = "GPB") As Boolean
        Try
            Dim objSS As New CostTrackingSpreadSheet
            Dim colConstructions As New quavovexList(Of Construction)

            objSS.FileName = strSpreadSheetFileName
            ' The title is the name without the extension, so "Tender.E" becomes "Tender". Replace
            ' removes every occurrence of ".E", not only a trailing one.
            objSS.Title = Replace(strSpreadSheetTitle, "." & My.Settings.NBSCT_FILE_EXTENSION, "")
            objSS.ProvisionalSumsContractCost = 0
            objSS.PercentageRetention = 0
            objSS.CAJobDataFileLocation = strCAJobLoc
            objSS.CAProjectName = ""
            ' Enum.Parse throws for a currency name that is not a member. That exception lands in
            ' the catch below and fails the whole creation.
            objSS.QUAVOVEXCurrency = CType([Enum].Parse(GetType(CostTrackingSpreadSheet.QUAVOVEXCurrencyValue), strCurrency), CostTrackingSpreadSheet.QUAVOVEXCurrencyValue)
            objSS.isSpecifierSpreadSheet = True

            'add prelim item
            Dim objConstr As New Construction
            objConstr.Index = "00"
            objConstr.Title = "Prelims"
            objConstr.AgreedCost = 0
            objSS.Constructions.Add(objConstr)

            'add ps item
            Dim objConstrPS As New Construction
            objConstrPS.Index = "PS"
            objConstrPS.Title = "Provisional Sums"
            objConstrPS.AgreedCost = 0
            objSS.Constructions.Add(objConstrPS)

            Dim blnSuccess As Boolean = True

            ' blnSuccess is passed ByRef so the reader can report that some lines were not
            ' imported.
            colConstructions = csvReader.Read(strCSVFileLocation, blnSuccess)
            If blnSuccess = False Then
                System.Windows.Forms.MessageBox.Show("Warning, it was not possible to automatically import all of the information in the CSV file. Please check your spreadsheet fully matches the original data source.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' Imported rows are appended after the two fixed rows, in the order the reader
            ' returned them.
            objSS.Constructions.AddRange(colConstructions)
            CostTrackingSpreadSheet.SaveToDisk(objSS, Nothing)
            Return True
        Catch objExcp As System.IO.IOException
            System.Windows.Forms.MessageBox.Show("QUAVOVEX Cost Tracking cannot access the csv file selected: it is being used by another person or program. " & _
                                                 "Please close any programs that may be using the file and try again.", My.Settings.NBSCT_APPLICATION_TITLE, _
                                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            Call MessageBox.Show("Could not create the Cost Tracking Spreadsheet", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same template as the CSV builder without the import: just the Prelims and
    ''' Provisional Sums rows, marked as a specifier spreadsheet, then saved.
    ''' </summary>
    Private Function CreateBlankSpreadSheet(ByVal strSpreadSheetTitle As String, ByVal strSpreadSheetFileName As String, _
                          Optional ByVal strCAJobLoc As String = "", _
                          Optional ByVal strCurrency As String = "GPB") As Boolean
        Try
            Dim objSS As New CostTrackingSpreadSheet
            objSS.FileName = strSpreadSheetFileName
            objSS.Title = Replace(strSpreadSheetTitle, "." & My.Settings.NBSCT_FILE_EXTENSION, "")
            objSS.ProvisionalSumsContractCost = 0
            objSS.PercentageRetention = 0
            objSS.CAJobDataFileLocation = strCAJobLoc
            objSS.CAProjectName = ""
            objSS.QUAVOVEXCurrency = CType([Enum].Parse(GetType(CostTrackingSpreadSheet.QUAVOVEXCurrencyValue), strCurrency), CostTrackingSpreadSheet.QUAVOVEXCurrencyValue)
            objSS.isSpecifierSpreadSheet = True

            'add prelim item
            Dim objConstr As New Construction
            objConstr.Index = "00"
            objConstr.Title = "Prelims"
            objConstr.AgreedCost = 0
            objSS.Constructions.Add(objConstr)

            'add ps item
            Dim objConstrPS As New Construction
            objConstrPS.Index = "PS"
            objConstrPS.Title = "Provisional Sums"
            objConstrPS.AgreedCost = 0
            objSS.Constructions.Add(objConstrPS)

            CostTrackingSpreadSheet.SaveToDisk(objSS, Nothing)
            Return True
        Catch ex As Exception
            Call MessageBox.Show("Could not create the Cost Tracking Spreadsheet", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Refuses a read-only source up front, with a message naming the source kind. A scheduler
    ''' source gives rows copying the number and title of each construction under each heading. Any
    ''' other type is opened as a specification, and its rows come from the tender summary XML when
    ''' the style sheet has one, or else from every worksection of every group. All rows start at
    ''' zero agreed cost and follow the two fixed rows.
    ''' </summary>
    Private Function CreateSpreadSheet(ByVal strSpreadSheetTitle As String, ByVal strSpreadSheetFileName As String, ByVal sSelectedQUAVOVEXFileType As NBSCTShared.QUAVOVEXFileType, _
                                        Optional ByVal strOriginalSchedule As String = "", _
                                        Optional ByVal strCAJobLoc As String = "", _
                                        Optional ByVal strCurrency As String = "GPB") As Boolean


        Try
            ' Logic check to see if the linked schedule file is read only. If it is we should indicate the problem NOW
            ' before the user has gone to the hassle of filling in the information in the wizard screen

            Dim sExtension As String

            ' GetAttributes throws for an empty or missing path, and the outer catch reports that
            ' as a failed creation. The source file therefore has to exist at this point, even
            ' though File.Exists is checked again further down.
            If (File.GetAttributes(strOriginalSchedule) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                sExtension = String.Empty
                ' A file type outside these cases leaves the source kind empty in the message.
                Select Case sSelectedQUAVOVEXFileType
                    Case NBSCTShared.QUAVOVEXFileType.QUAVOVEXBuildingSpecification, NBSCTShared.QUAVOVEXFileType.QUAVOVEXEngServicesSpecification, NBSCTShared.QUAVOVEXFileType.QUAVOVEXLandscapeSpecification
                        sExtension = "specification"
                    Case NBSCTShared.QUAVOVEXFileType.QUAVOVEXBuildingPreliminaries, NBSCTShared.QUAVOVEXFileType.QUAVOVEXEngServicesPreliminaries, NBSCTShared.QUAVOVEXFileType.QUAVOVEXLandscapePreliminaries
                        sExtension = "contract preliminaries"
                    Case NBSCTShared.QUAVOVEXFileType.QUAVOVEXScheduler
                        sExtension = "schedule of work"
                End Select
                MessageBox.Show("It was not possible to create the Cost Tracking spreadsheet from the selected " & sExtension & ". The file is read-only.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Select Case sSelectedQUAVOVEXFileType

                ' This branch does not set isSpecifierSpreadSheet, unlike the other builders, so
                ' the View Schedule command later targets the scheduler.
                Case NBSCTShared.QUAVOVEXFileType.QUAVOVEXScheduler

                    'Create a CostTrackingSpreadsheet Object from the items
                    Dim objSS As New CostTrackingSpreadSheet
                    objSS.FileName = strSpreadSheetFileName
                    objSS.Title = Replace(strSpreadSheetTitle, "." & My.Settings.NBSCT_FILE_EXTENSION, "")
                    objSS.OriginalSchedulerFileLocation = strOriginalSchedule
                    objSS.ProvisionalSumsContractCost = 0
                    objSS.PercentageRetention = 0
                    objSS.CAJobDataFileLocation = strCAJobLoc
                    objSS.CAProjectName = ""
                    objSS.QUAVOVEXCurrency = CType([Enum].Parse(GetType(CostTrackingSpreadSheet.QUAVOVEXCurrencyValue), strCurrency), CostTrackingSpreadSheet.QUAVOVEXCurrencyValue)

                    'add prelim item
                    Dim objConstr As New Construction

                    objConstr.Index = "00"
                    objConstr.Title = "Prelims"
                    objConstr.AgreedCost = 0
                    objSS.Constructions.Add(objConstr)

                    'add ps item
                    Dim objConstrPS As New Construction
                    objConstrPS.Index = "PS"
                    objConstrPS.Title = "Provisional Sums"
                    objConstrPS.AgreedCost = 0
                    objSS.Constructions.Add(objConstrPS)

                    ' Without an existing source file, only the two fixed rows are saved.
                    If Not String.IsNullOrEmpty(strOriginalSchedule) AndAlso File.Exists(strOriginalSchedule) Then
                        ' Each heading's GetConstructions(True) supplies rows indexed by
                        ' construction number. For example, constructions 1.1 and 1.2 under one
                        ' heading add rows "1.1" and "1.2" after "00" and "PS".
                        Dim objSOW As New clsScheduleDocument(strOriginalSchedule, False)
                        Dim objHeadings As New List(Of SDHeading)
                        Dim objConstructions As List(Of SDConstruction)
                        Dim objLinks As New List(Of String)

                        objHeadings = objSOW.GetHeadings()
                        For Each objHeading As SDHeading In objHeadings
                            objConstructions = objHeading.GetConstructions(True)
                            For Each objConstruction As SDConstruction In objConstructions
                                objConstr = New Construction
                                objConstr.Index = objConstruction.Number
                                objConstr.Title = objConstruction.Title
                                objConstr.AgreedCost = 0
                                objSS.Constructions.Add(objConstr)
                                objConstr = Nothing
                            Next
                        Next
                        System.GC.Collect()
                    End If

                    CostTrackingSpreadSheet.SaveToDisk(objSS, Nothing)
                    Return True

                Case Else
                    Dim objSS As New CostTrackingSpreadSheet
                    objSS.FileName = strSpreadSheetFileName
                    objSS.Title = Replace(strSpreadSheetTitle, "." & My.Settings.NBSCT_FILE_EXTENSION, "")
                    objSS.OriginalSchedulerFileLocation = strOriginalSchedule
                    objSS.ProvisionalSumsContractCost = 0
                    objSS.PercentageRetention = 0
                    objSS.CAJobDataFileLocation = strCAJobLoc
                    objSS.CAProjectName = ""
                    objSS.QUAVOVEXCurrency = CType([Enum].Parse(GetType(CostTrackingSpreadSheet.QUAVOVEXCurrencyValue), strCurrency), CostTrackingSpreadSheet.QUAVOVEXCurrencyValue)
                    objSS.isSpecifierSpreadSheet = True
                    'add prelim item
                    Dim objConstr As New Construction
                    objConstr.Index = "00"
                    objConstr.Title = "Prelims"
                    objConstr.AgreedCost = 0
                    objSS.Constructions.Add(objConstr)

                    'add ps item
                    Dim objConstrPS As New Construction
                    objConstrPS.Index = "PS"
                    objConstrPS.Title = "Provisional Sums"
                    objConstrPS.AgreedCost = 0
                    objSS.Constructions.Add(objConstrPS)

                    ' Without an existing source file, only the two fixed rows are saved, with the
                    ' sheet still marked as a specifier spreadsheet.
                    If Not String.IsNullOrEmpty(strOriginalSchedule) AndAlso File.Exists(strOriginalSchedule) Then
                        ' load the ss file
                        Dim sSpecData As Specification = Nothing
                        Dim sSubDir As String = String.Empty
                        ' this will be the only time costtracking references the specdata2.ocx file.
                        ' new object ..
                        Dim objSpecDataObj2 As QuavovexPerspective = New QuavovexPerspective

                        ' assign appropriate product ID value
                        Select Case sSelectedQUAVOVEXFileType
                            ' Preliminaries and specification variants of the same product map to
                            ' one product id, and any other type falls back to Building.
                            Case NBSCTShared.QUAVOVEXFileType.QUAVOVEXBuildingPreliminaries, NBSCTShared.QUAVOVEXFileType.QUAVOVEXBuildingSpecification
                                objSpecDataObj2.ProductId = smProductID.Building
                            Case NBSCTShared.QUAVOVEXFileType.QUAVOVEXEngServicesPreliminaries, NBSCTShared.QUAVOVEXFileType.QUAVOVEXEngServicesSpecification
                                objSpecDataObj2.ProductId = smProductID.EngServices
                            Case NBSCTShared.QUAVOVEXFileType.QUAVOVEXLandscapePreliminaries, NBSCTShared.QUAVOVEXFileType.QUAVOVEXLandscapeSpecification
                                objSpecDataObj2.ProductId = smProductID.Landscape
                            Case Else
                                objSpecDataObj2.ProductId = smProductID.Building
                        End Select

                        ' The security file is read from the Resources folder next to the
                        ' executable.
                        objSpecDataObj2.SecurityFile = My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath, _
                                                                                                "Resources\security.psps")

                        ' Open the spec
                        Dim strPwd As String = Me.GetSpecDataPwd()
                        ' The password comes from GetSpecDataPwd. A failure to open goes to the
                        ' outer catch, and nothing is saved.
                        sSpecData = objSpecDataObj2.OpenSpecification(strOriginalSchedule, strPwd)

                        ' Errors while reading rows are shown, but the spreadsheet is still saved
                        ' with the rows added before the failure. The Finally closes both the
                        ' specification and the reader object in every case.
                        Try
                            Dim objStyleSheet As StyleSheet = sSpecData.StyleSheet
                            ' if this is a contract preliminaries then we need to add in the tender summary items as construction items
                            If objStyleSheet.TenderSummaryXML <> "" Then
                                Dim doc As XmlDocument = New XmlDocument()
                                ' A null resolver stops LoadXml from fetching external resources
                                ' such as DTDs.
                                doc.XmlResolver = Nothing
                                doc.LoadXml(objStyleSheet.TenderSummaryXML)
                                ' Selects TSItem elements at any depth of the tender summary.
                                Dim objTSItemXmlNodeList As System.Xml.XmlNodeList = doc.SelectNodes("//TSItem")
                                Dim x As Integer = 1

                                For Each objTSItemXmlElement As XmlElement In objTSItemXmlNodeList
                                    ' read all of the information from the line.
                                    Dim objConstSSElement As New Construction
                                    ' Space items are skipped and do not use up an index. For
                                    ' items Main, Space and Extra, the rows get indexes 1 and 2.
                                    If objTSItemXmlElement.GetAttribute("Type") <> "Space" Then
                                        For Each element As XmlElement In objTSItemXmlElement.ChildNodes
                                            ' Just pick the code, Title and AgreedCost from the XML Schedule.
                                            Select Case element.Name
                                                Case "Code"
                                                    objConstSSElement.VisibleKey = element.InnerText
                                                Case "Title"
                                                    objConstSSElement.Title = element.InnerText
                                                Case "Cost"
                                                    ' A cost such as "TBC" that does not parse as a
                                                    ' Double gives an agreed cost of 0.
                                                    If Double.TryParse(element.InnerText, objConstSSElement.AgreedCost) = False Then
                                                        objConstSSElement.AgreedCost = 0
                                                    End If
                                                Case Else
                                                    'ignore
                                            End Select
                                        Next
                                        ' These rows are numbered 1, 2, 3 and so on, while the
                                        ' tender Code goes into VisibleKey.
                                        objConstSSElement.Index = x
                                        x = x + 1
                                        objSS.Constructions.Add(objConstSSElement)
                                        objConstSSElement = Nothing
                                    End If

                                Next
                            Else
                                Dim x As Integer = 1

                                ' Both branches below add identical rows, so schedule and
                                ' non-schedule groups alike contribute all their worksections, in
                                ' group order, with a single running index.
                                For Each objGroup As Group In sSpecData.Groups
                                    'pick up the worksections for both include and exclude QUAVOVEX schedule groups
                                    If Not objGroup.IsScheduleGroup Then
                                        For Each objWorksection As Worksection In objGroup.Worksections
                                            Dim objConstSSElement As New Construction
                                            objConstSSElement.VisibleKey = objWorksection.Key
                                            objConstSSElement.Title = objWorksection.Title
                                            objConstSSElement.AgreedCost = 0
                                            objConstSSElement.Index = x
                                            x = x + 1
                                            objSS.Constructions.Add(objConstSSElement)
                                            objConstSSElement = Nothing
                                        Next
                                    Else
                                        For Each objWorksection As Worksection In objGroup.Worksections
                                            Dim objConstSSElement As New Construction
                                            objConstSSElement.VisibleKey = objWorksection.Key
                                            objConstSSElement.Title = objWorksection.Title
                                            objConstSSElement.AgreedCost = 0
                                            objConstSSElement.Index = x
                                            x = x + 1
                                            objSS.Constructions.Add(objConstSSElement)
                                            objConstSSElement = Nothing
                                        Next
                                    End If

                                Next
                            End If

                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                        Finally
                            If Not sSpecData Is Nothing Then
                                sSpecData.Close()
                            End If

                            sSpecData = Nothing
                            If Not objSpecDataObj2 Is Nothing Then
                                objSpecDataObj2.Close()
                                objSpecDataObj2 = Nothing
                            End If
                            GC.Collect()
                        End Try


                    End If
                    ' Also reached after the Finally when reading the specification failed part
                    ' way through.
                    CostTrackingSpreadSheet.SaveToDisk(objSS, Nothing)
                    Return True

            End Select

        Catch ex As Exception
            ' Outer failures show the message, the stack trace and a generic notice, then return
            ' False so the caller opens nothing.
            MessageBox.Show(ex.Message)
            MessageBox.Show(ex.StackTrace)
            Call MessageBox.Show("Could not create the Cost Tracking Spreadsheet", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decodes the Base64 constant as ASCII text. FromBase64String throws on text that is not valid
    ''' Base64.
    ''' </summary>
    Friend Function GetSpecDataPwd() As String
        Return Encoding.ASCII.GetString(System.Convert.FromBase64String(SPECDATA_PWD))
    End Function

    ''' <summary>
    ''' Builds the two fixed rows plus one row per wizard item, indexed in steps of ten. Items
    ''' "Walls" and "Roof" become rows "10" and "20" after "00" and "PS". File name, title and
    ''' schedule location stay empty, and the currency is fixed to the GPB member. Any failure shows
    ''' a message and returns Nothing.
    ''' </summary>
    Private Function CreateSpreadSheetObjectFromList(ByVal colItems As ArrayList) As CostTrackingSpreadSheet
        Try
            'Create a CostTrackingSpreadsheet Object from the items
            Dim objSS As New CostTrackingSpreadSheet
            objSS.FileName = ""
            objSS.Title = ""
            objSS.OriginalSchedulerFileLocation = ""
            objSS.ProvisionalSumsContractCost = 0
            objSS.PercentageRetention = 0
            objSS.CAJobDataFileLocation = ""
            objSS.CAProjectName = ""
            objSS.QUAVOVEXCurrency = CType([Enum].Parse(GetType(CostTrackingSpreadSheet.QUAVOVEXCurrencyValue), "GPB"), CostTrackingSpreadSheet.QUAVOVEXCurrencyValue)


            Dim objConstr As New Construction
            objConstr.Index = "00"
            objConstr.Title = "Prelims"
            objConstr.AgreedCost = 0
            objSS.Constructions.Add(objConstr)
            Dim objConstrPS As New Construction
            objConstrPS.Index = "PS"
            objConstrPS.Title = "Provisional Sums"
            objConstrPS.AgreedCost = 0
            objSS.Constructions.Add(objConstrPS)
            ' start index count
            Dim x As Integer = 10
            Dim objConstrMain As Construction

            ' A non-string entry in the list fails the conversion, and the catch below turns that
            ' into a Nothing result.
            For Each strItem As String In colItems
                objConstrMain = New Construction
                objConstrMain.Index = x.ToString
                objConstrMain.Title = strItem
                objConstrMain.AgreedCost = 0
                objSS.Constructions.Add(objConstrMain)
                objConstrMain = Nothing
                x = x + 10
            Next

            Return objSS

        Catch ex As Exception
            Call MessageBox.Show("Could not create the Cost Tracking Spreadsheet", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Closes the current document first, and a cancel aborts. The open dialog then starts in the
    ''' last-used folder. The chosen folder is remembered, and the file is opened through the path
    ''' overload.
    ''' </summary>
    Private Sub OpenSpreadSheet()
        'check current document is saved
        If m_objSpreadSheetManager Is Nothing Then
            ' do nothing
        ElseIf m_objSpreadSheetManager.CloseSpreadSheet(False) = False Then
            Exit Sub
        End If
        With OpenFileDialog1
            .Filter = "Cost Tracking Spreadsheets (*." & My.Settings.NBSCT_FILE_EXTENSION & ")|*." & My.Settings.NBSCT_FILE_EXTENSION
            .Title = "Open Cost Tracking spreadsheet"
            .Multiselect = False
            .FileName = ""
            'default location to place created spreadsheets
            .InitialDirectory = NBSCTShared.StartUpFilePath
            If OpenFileDialog1.ShowDialog(Me.ParentWindow) = Windows.Forms.DialogResult.OK Then
                Dim strFileName As String = ""
                strFileName = OpenFileDialog1.FileName
                'open the file name
                If Not strFileName = "" Then
                    NBSCTShared.StartUpFilePath = New FileInfo(strFileName).Directory.FullName
                    Me.OpenSpreadSheet(strFileName)
                Else
                    'no file selected, start up page still loaded.
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Called by the host to hide the welcome browser. CloseSpreadSheet shows it again.
    ''' </summary>
    Public Sub HideWelcomeScreen()
        m_objStartUpManager.WBStartUp.Visible = False
    End Sub

    ''' <summary>
    ''' Opens a file into the existing spreadsheet manager, and a missing file offers to browse
    ''' instead. On success the title shows the file name, document buttons are enabled and the path
    ''' goes to the recent list, which rebuilds the submenu. Save stays disabled until the manager
    ''' raises EnableSaveItems. Any failure shows one message, and the wait cursor is reset in every
    ''' case.
    ''' </summary>
    Public Sub OpenSpreadSheet(ByVal filename As String)
        If Not My.Computer.FileSystem.FileExists(filename) Then
            If MessageBox.Show("Unable to locate spreadsheet." & ControlChars.CrLf & ControlChars.CrLf & _
                               "Would you like to browse to another?", _
                               My.Settings.NBSCT_APPLICATION_TITLE, _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question, _
                               MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                OpenSpreadSheet()
            End If
        ElseIf filename Is Nothing Then
            OpenSpreadSheet()
        Else
            'Use of spreadsheetmanager
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The manager must already exist, which setting RunMode ensures. The second
                ' argument to Init is passed literally.
                Dim strTitle As String
                'Init spreadsheetmanager
                m_objSpreadSheetManager.Init(filename, "<insert filename here>", Me.RunMode, Me.ParentWindow)
                strTitle = New FileInfo(filename).Name
                ' A read-only "Job.E" gives the title "Job.E (Read-Only) - " followed by the
                ' application title.
                If New FileInfo(filename).IsReadOnly = True Then
                    strTitle = strTitle & " (Read-Only)"
                End If
                RaiseEvent ChangeTitleBar(strTitle & " - " & My.Settings.NBSCT_APPLICATION_TITLE)
                'Register in MRU
                EnableDocumentDependantButtons(True)
                'Move to MRU function
                AddItemToMRU(filename)
                Dim objMRU As ArrayList = GetMRU()

                If objMRU.Count > 0 Then
                    tsm_File_RecentFiles.Enabled = True
                    Dim strItem As String = Nothing
                    Dim objMRUCollection As ToolStripItemCollection
                    objMRUCollection = tsm_File_RecentFiles.DropDownItems
                    ' clear MRU
                    objMRUCollection.Clear()
                    ' Rebuilt from storage after the add, so the file just opened appears in the
                    ' submenu.
                    For Each objItem In objMRU
                        strItem = objItem
                        objMRUCollection.Add(strItem, Nothing, AddressOf tsm_Recently_Used_Item_Click)
                    Next
                    objMRUCollection = Nothing

                Else
                    tsm_File_RecentFiles.Enabled = False
                End If


                ' Save starts disabled because the file has only just been loaded.
                EnableSaveItems(False)
            Catch ex As Exception
                Call MessageBox.Show("Unable to open spreadsheet.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Goes to Save As when the sheet has no location, when its file no longer exists, or when the
    ''' file is read-only. Otherwise it overwrites in place by passing Nothing as the target.
    ''' </summary>
    Public Sub SaveSpreadSheet()
        'get spreadsheet location
        Dim strFileName As String = m_objSpreadSheetManager.SpreadSheetLocation
        If String.IsNullOrEmpty(strFileName) Then
            ' spreadsheet never saved, do saveas
            Me.DoSaveAs()
        ElseIf Not New FileInfo(strFileName).Exists Then
            DoSaveAs()
        ElseIf New FileInfo(strFileName).IsReadOnly Then
            DoSaveAs()
        Else
            m_objSpreadSheetManager.SaveOpenSpreadSheetToDisk(Nothing)
        End If
    End Sub

    Public Sub PrintSpreadSheet()
        m_objSpreadSheetManager.PrintSpreadsheet()
    End Sub

    ''' <summary>
    ''' Exports to a CSV file named after the spreadsheet, so a sheet named "Costs" suggests
    ''' "Costs.csv". The user is then offered to open the file with its associated program. Only a
    ''' failure while opening it is caught and reported.
    ''' </summary>
    Public Sub ExportSpreadSheet()

        With SaveFileDialog1
            .DefaultExt = ".csv"
            .FileName = m_objSpreadSheetManager.SpreadSheetName & ".csv"
            .Filter = "CSV (Comma delimited) (*.csv)|*.csv"
            .InitialDirectory = NBSCTShared.StartUpFilePath
            If .ShowDialog(Me.ParentWindow) = Windows.Forms.DialogResult.OK Then
                Dim objFileInfo As FileInfo
                Dim filename As String
                filename = .FileName
                'Export file
                If Not filename.EndsWith(".csv") Then
                    filename = filename & ".csv"
                End If
                objFileInfo = New FileInfo(filename)

                'Export to location here
                m_objSpreadSheetManager.ExportSpreadSheet(filename)

                Dim enmResult As MsgBoxResult
                Const strStart As String = "Data successfully exported." & ControlChars.CrLf & ControlChars.CrLf
                enmResult = MessageBox.Show(strStart & "Would you like to open this file?", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If enmResult = MsgBoxResult.Yes Then
                    Dim ProcessProperites As System.Diagnostics.Process
                    ProcessProperites = New System.Diagnostics.Process
                    Try
                        ProcessProperites.StartInfo.FileName = filename
                        ' Shell execution lets the CSV open in whichever program is associated
                        ' with the extension.
                        ProcessProperites.StartInfo.UseShellExecute = True
                        ProcessProperites.StartInfo.CreateNoWindow = False
                        ProcessProperites.Start()
                    Catch ex As Exception
                        MessageBox.Show("Error exporting the data." & ControlChars.CrLf & ControlChars.CrLf & ex.Message, My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            Else
                'User cancelled save dialogue
            End If
        End With
    End Sub

    Public Sub SendSpreadsheet()
        m_objSpreadSheetManager.SendSpreadSheet()
    End Sub

    ''' <summary>
    ''' Turns on or off every command that needs an open document. Disabling also turns off the
    ''' three insert items, while enabling leaves them for EnableInsertMenuItems to decide.
    ''' </summary>
    Public Sub EnableDocumentDependantButtons(ByVal boolStatus As Boolean)
        'menu
        tsm_File_Close.Enabled = boolStatus
        tsm_File_Save.Enabled = boolStatus
        tsm_File_SaveAs.Enabled = boolStatus
        tsm_File_Export.Enabled = boolStatus
        tsm_File_Print.Enabled = boolStatus
        tsm_File_SendTo.Enabled = boolStatus

        If boolStatus = False Then
            tsm_Edit_InsertAddPay.Enabled = False
            tsm_Edit_InsertProgPer.Enabled = False
            tsm_Edit_InsInstrItem.Enabled = False
        End If

        ' The inline toolbar toggle is enabled only for an open specifier spreadsheet, which makes
        ' enabling depend on the manager existing.
        If boolStatus Then
            If m_objSpreadSheetManager.isSpecifierSpreadSheet Then
                mnuEditInlineToolbar.Enabled = True
            Else
                mnuEditInlineToolbar.Enabled = False
            End If
        Else
            mnuEditInlineToolbar.Enabled = False
        End If

        'Toolbar
        tsb_Save.Enabled = boolStatus
        tsb_print.Enabled = boolStatus
        tsb_SendTo.Enabled = boolStatus
        tsb_Export.Enabled = boolStatus
    End Sub

    ''' <summary>
    ''' Cost tracking mode shows the create and insert commands. Perspective mode hides them, along
    ''' with the launcher for perspective itself. Any other mode leaves visibility unchanged.
    ''' </summary>
    Public Sub EnableApplicationSpecificButtons()
        Select Case RunMode
            Case NBSCTShared.CTRunMode.CostTracking
                ' show the add buttons
                tsm_File_New.Visible = True
                tsb_New.Visible = True
                tsm_Edit_InsInstrItem.Visible = True
                tsm_Edit_InsertAddPay.Visible = True
                ToolStripSeparator_Add.Visible = True

            Case NBSCTShared.CTRunMode.QUAVOVEXPerspective
                tsb_LaunchQUAVOVEXPersp.Visible = False
                tsm_Tools_LaunchQUAVOVEX_Persp.Visible = False
                tsm_File_New.Visible = False
                tsb_New.Visible = False
                tsm_Edit_InsInstrItem.Visible = False
                tsm_Edit_InsertAddPay.Visible = False
                ToolStripSeparator_Add.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Controls only the Save menu item and toolbar button. Save As keeps following the document
    ''' state.
    ''' </summary>
    Public Sub EnableSaveItems(ByVal boolEnable As Boolean)
        'Enable/Disable save 
        If boolEnable Then
            tsm_File_Save.Enabled = True
            tsb_Save.Enabled = True
        Else
            tsm_File_Save.Enabled = False
            tsb_Save.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Asks the manager to close, and the flag decides whether a cancel is offered. A refused close
    ''' returns False and changes nothing. When exiting, it returns True at once. Otherwise the
    ''' managers are cleared and rebuilt, the welcome page and plain title come back, the print
    ''' progress period setting is reset to 0 and saved, and View Schedule is disabled.
    ''' </summary>
    Public Function CloseSpreadSheet(Optional ByVal doNotAllowCancel As Boolean = False) As Boolean
        If m_objSpreadSheetManager.CloseSpreadSheet(doNotAllowCancel) Then
            If m_boolExiting Then
                Return True
            Else
                'set
                m_objSpreadSheetManager.SetAllObjectsToNothing()
                ' Rebuilding creates new manager objects, so no state from the closed document
                ' survives.
                InitUIManagerClasses()
                EnableDocumentDependantButtons(False)
                'reset window name
                RaiseEvent ChangeTitleBar(My.Settings.NBSCT_APPLICATION_TITLE)
                'show startup page if needed
                m_objStartUpManager.WBStartUp.Visible = True
                'reset screensettings for all forms = to default
                My.Settings.Print_SelectedPP = 0
                My.Settings.Save()
                tsm_Tools_ViewSched.Enabled = False
                Return True
            End If

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shows or hides the toolbar and the menu bar together.
    ''' </summary>
    Public Sub ShowToolStrip(ByVal boolShow As Boolean)
        If boolShow = True Then
            ToolStrip1.Visible = True
            MenuStrip1.Visible = True
        Else
            ToolStrip1.Visible = False
            MenuStrip1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Looks up the install location for the requested application under the local machine registry
    ''' and starts it, passing the file when one is given. When the key or its value is missing, the
    ''' product web page is opened in the browser instead. Any exception, including a failed start,
    ''' is ignored.
    ''' </summary>
    Private Sub LaunchExternalApp(ByVal AppToLaunch As NBSCTShared.QUAVOVEXExternalApps, Optional ByVal FileToOpen As String = "")
        Try
            Dim objAppDetails As Microsoft.Win32.RegistryKey
            Dim strRegPath As String

            Select Case AppToLaunch
                Case NBSCTShared.QUAVOVEXExternalApps.QUAVOVEXScheduler
                    ' OpenSubKey returns Nothing when the key does not exist, which falls through
                    ' to the web page.
                    objAppDetails = My.Computer.Registry.LocalMachine.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Installation")
                    If Not objAppDetails Is Nothing Then
                        strRegPath = objAppDetails.GetValue("InstallPath")
                        If Not strRegPath = "" Then
                            If Not String.IsNullOrEmpty(FileToOpen) Then
                                ' The install path is joined with the executable name, and the
                                ' file is passed without added quotes.
                                System.Diagnostics.Process.Start(My.Computer.FileSystem.CombinePath(strRegPath, "Scheduler.exe"), FileToOpen)
                            Else
                                System.Diagnostics.Process.Start(My.Computer.FileSystem.CombinePath(strRegPath, "Scheduler.exe"))
                            End If
                            Exit Sub
                        End If
                    End If
                    System.Diagnostics.Process.Start("iexplore.exe", "http://www.software-vendor.example/products/scheduler/")

                Case NBSCTShared.QUAVOVEXExternalApps.QUAVOVEXContractAdministrator
                    objAppDetails = My.Computer.Registry.LocalMachine.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEX Contract Administrator\Install")
                    If Not objAppDetails Is Nothing Then
                        strRegPath = objAppDetails.GetValue("InstallLocation")
                        If Not strRegPath = "" Then
                            ' The install location is concatenated directly with the relative
                            ' path, so the stored value must end with a path separator.
                            System.Diagnostics.Process.Start(strRegPath & "QUAVOVEX Contract Administrator\QUAVOVEXContractAdministrator.exe")
                            Exit Sub
                        End If
                    End If
                    System.Diagnostics.Process.Start("iexplore.exe", "http://www.software-vendor.example/products/contract-administrator/")

                Case NBSCTShared.QUAVOVEXExternalApps.QUAVOVEXPerspective
                    objAppDetails = My.Computer.Registry.LocalMachine.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEXPerspective\Install")
                    If Not objAppDetails Is Nothing Then
                        strRegPath = objAppDetails.GetValue("InstallLocation")
                        If Not strRegPath = "" Then
                            ' Here the stored value itself is started as the program, and no file
                            ' is passed.
                            System.Diagnostics.Process.Start(strRegPath)
                            Exit Sub
                        End If
                    End If
                    System.Diagnostics.Process.Start("iexplore.exe", "http://www.software-vendor.example/perspective/")

                Case NBSCTShared.QUAVOVEXExternalApps.QUAVOVEXBuilding
                    objAppDetails = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Install")
                    If Not objAppDetails Is Nothing Then
                        strRegPath = objAppDetails.GetValue("InstallLocation")
                        If Not strRegPath = "" Then
                            If Not String.IsNullOrEmpty(FileToOpen) Then
                                ' The file is wrapped in double quotes so that a path containing
                                ' spaces arrives as one argument.
                                System.Diagnostics.Process.Start(strRegPath, """" & FileToOpen & """")
                            Else
                                System.Diagnostics.Process.Start(strRegPath)
                            End If

                            Exit Sub
                        End If
                    End If
                    System.Diagnostics.Process.Start("iexplore.exe", "http://www.software-vendor.example/products/building/")

                Case NBSCTShared.QUAVOVEXExternalApps.QUAVOVEXEngServices
                    objAppDetails = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Install")
                    If Not objAppDetails Is Nothing Then
                        strRegPath = objAppDetails.GetValue("InstallLocation")
                        If Not strRegPath = "" Then
                            If Not String.IsNullOrEmpty(FileToOpen) Then
                                System.Diagnostics.Process.Start(strRegPath, """" & FileToOpen & """")

                            Else
                                System.Diagnostics.Process.Start(strRegPath)
                            End If
                            Exit Sub
                        End If
                    End If
                    System.Diagnostics.Process.Start("iexplore.exe", "http://www.software-vendor.example/products/engineering-services/")

                Case NBSCTShared.QUAVOVEXExternalApps.QUAVOVEXLandscape
                    objAppDetails = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Install")
                    If Not objAppDetails Is Nothing Then
                        strRegPath = objAppDetails.GetValue("InstallLocation")
                        If Not strRegPath = "" Then
                            If Not String.IsNullOrEmpty(FileToOpen) Then
                                System.Diagnostics.Process.Start(strRegPath, """" & FileToOpen & """")
                            Else
                                System.Diagnostics.Process.Start(strRegPath)
                            End If
                            Exit Sub
                        End If
                    End If
                    System.Diagnostics.Process.Start("iexplore.exe", "http://www.software-vendor.example/products/landscape/")
            End Select

        Catch ex As Exception
            'Probably not registered
        End Try
    End Sub

    ''' <summary>
    ''' Shows the comparison form modally over the parent window.
    ''' </summary>
    Private Sub LaunchCompareTenderSums()
        Dim objfrmCTCompare As New frmCostTrackingCompare
        objfrmCTCompare.ShowDialog(Me.ParentWindow)
    End Sub

    ''' <summary>
    ''' Used for the maximised case. It stores IsMaximised as 1 and leaves the last normal bounds in
    ''' place for the next start.
    ''' </summary>
    Public Sub PersistWindowPosition(ByVal boolMaxamised As Boolean)
        Try
            NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", 1, REG_SZ)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores the normal-state bounds and clears the maximised flag. The FormStartUp properties
    ''' read these back on the next start.
    ''' </summary>
    Public Sub PersistWindowPosition(ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal intLeft As Integer, ByVal intTop As Integer)
        ' Set the values of the global variables to those passed in by the calling application
        NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "IsMaximised", 0, REG_SZ)
        NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Width", intWidth, REG_SZ)
        NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Height", intHeight, REG_SZ)
        NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Left", intLeft, REG_SZ)
        NBSCTShared.SetKeyValue(CONST_REG_SIZEKEY, "Top", intTop, REG_SZ)
    End Sub

    Private Sub tsm_Help_LaunchHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Help_LaunchHelp.Click
        ViewHelp()
    End Sub

    ''' <summary>
    ''' Opens the welcome topic from the help file at the resource path, with the welcome browser as
    ''' parent.
    ''' </summary>
    Private Sub ViewHelp()
        Help.ShowHelp(wbStartUp, modMakeResource.MakeResource(modMakeResource.enResType.resPath, ""), HelpNavigator.Topic, "CostTrackingWelcome.htm")
    End Sub

    ''' <summary>
    ''' Shortcuts are turned off on every key press and turned back on only for Delete, so Delete is
    ''' the only browser shortcut the spreadsheet keeps.
    ''' </summary>
    Private Sub wbSpreadSheet_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles wbSpreadSheet.PreviewKeyDown
        'shortcuts are enabled until reset
        Me.wbSpreadSheet.WebBrowserShortcutsEnabled = False
        If e.KeyCode = Keys.Delete Then
            'allow delete
            Me.wbSpreadSheet.WebBrowserShortcutsEnabled = True
        End If
    End Sub
#End Region

#Region "Public Interface"
    ''' <summary>
    ''' Closes without offering cancel and with m_boolExiting set, so CloseSpreadSheet skips the UI
    ''' rebuild.
    ''' </summary>
    Public Sub ForceClose()
        m_boolExiting = True
        CloseSpreadSheet(True)
    End Sub

#End Region

    Private Sub tsm_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_File.Click
    End Sub

    Private Sub wbStartUp_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbStartUp.DocumentCompleted

    End Sub

    ''' <summary>
    ''' Stores the checked state in user settings. InitUIManagerClasses reads it back into the menu
    ''' item.
    ''' </summary>
    Private Sub mnuEditInlineToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditInlineToolbar.Click
        ' set the user preference
        My.Settings.DISPLAY_INLINE_TOOLBAR = mnuEditInlineToolbar.Checked()

    End Sub

    ''' <summary>
    ''' When the page and the element exist, fills the welcome page's divUpdates element with the
    ''' update status; otherwise it jumps to SkipMDC. If the check came from the menu, the info page
    ''' is then opened with the product, version and volume serial in the query string. All
    ''' exceptions are ignored.
    ''' </summary>
    Private Sub m_objOnlineUpdates_GetVersionsCompleted() Handles m_objOnlineUpdates.GetVersionsCompleted
        ' All values gathered and the clsQUAVOVEXOnlineUpdates class obj now has
        ' all the values we need
        Dim strMDCURL As String
        Dim strInfoSiteURL As String
        Dim hDivAvailUpdates As HtmlElement
        Dim hDoc As HtmlDocument
        Dim strLink As String

        Try


            hDoc = m_objStartUpManager.WBStartUp.Document

            ' Stop if doc not available
            If hDoc Is Nothing Then GoTo SkipMDC
            If hDoc.DomDocument Is Nothing Then GoTo SkipMDC

            ' get the div or return
            hDivAvailUpdates = hDoc.GetElementById("divUpdates")
            If hDivAvailUpdates Is Nothing Then GoTo SkipMDC
            If hDivAvailUpdates.DomElement Is Nothing Then GoTo SkipMDC

            Select Case m_objOnlineUpdates.SoftwareUpdateAvailable
                Case clsQUAVOVEXOnlineUpdates.enUpdate.Unknown
                    hDivAvailUpdates.InnerText = "Update information not available"
                Case clsQUAVOVEXOnlineUpdates.enUpdate.None
                    hDivAvailUpdates.InnerText = "Your software is up to date."
                Case clsQUAVOVEXOnlineUpdates.enUpdate.Available
                    strMDCURL = String.Format("{0}?Product={1}&Version={2}&KeyString={3}", m_objOnlineUpdates.InfoURL, "CostTracking", My.Application.Info.Version, modCommon.GetVolumeSerial(""))
                    ' The {0} placeholder is filled with String.Replace rather than String.Format.
                    strLink = "<a href=""javascript:LaunchUpdate('{0}')"" class=aHelp >An update is available.</a>"
                    hDivAvailUpdates.InnerHtml = strLink.Replace("{0}", strMDCURL)

            End Select

SkipMDC:

            ' Only a check started from the menu reaches here with the flag set; the check started
            ' on page load leaves it False.
            If m_boolCheckUpdates = True Then
                m_boolCheckUpdates = False
                ' launch default browser and go to the MDC page, passing in version info
                ' use string.format feature
                strInfoSiteURL = String.Format("{0}?Product={1}&Version={2}&KeyString={3}", m_objOnlineUpdates.InfoURL, "CostTracking", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString, modCommon.GetVolumeSerial(""))
                m_boolCheckUpdates = False
                ' Starting a URL opens it in the default browser.
                System.Diagnostics.Process.Start(strInfoSiteURL)

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tsm_Help_AboutCosting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Help_AboutCosting.Click
        ' Launch the frmAbout.quavovex form
        Dim frmAbout As New QuadeLix.frmAbout("Cost Tracking", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        frmAbout.ShowDialog()
    End Sub


    ''' <summary>
    ''' Sets the flag before replacing the field, so the new instance's completion handler sees it.
    ''' Assigning to the WithEvents field unhooks the previous instance.
    ''' </summary>
    Private Sub mnuCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckForUpdates.Click
        ' Force online updates to run
        m_boolCheckUpdates = True

        m_objOnlineUpdates = New clsQUAVOVEXOnlineUpdates(True, "CostTracking", "")
        ' If the version is out of date then the info page is launched in the browser
    End Sub

#Region "F1 Key handling"
    ''' <summary>
    ''' Wired to both browsers, so F1 opens help from the welcome page and from the spreadsheet
    ''' alike.
    ''' </summary>
    Private Sub wbStartUp_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles wbStartUp.PreviewKeyDown, wbSpreadSheet.PreviewKeyDown
        If e.KeyCode = Keys.F1 Then
            ViewHelp()
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Shows the default frmOptions instance modally.
    ''' </summary>
    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        Dim frmOpt As New frmOptions
        My.Forms.frmOptions.ShowDialog()
    End Sub

End Class
