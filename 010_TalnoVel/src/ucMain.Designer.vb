<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMain
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.tsm_File = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_File_New = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_File_Open = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_File_Close = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_File_Save = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_File_SaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_File_Export = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_File_Print = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_File_SendTo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_File_RecentFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator_Exit = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_File_Exit = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Edit = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Edit_Undo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Edit_Cut = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Edit_Copy = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Edit_Paste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditInlineToolbar = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator_Add = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_Edit_InsInstrItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Edit_InsertAddPay = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_Edit_InsertProgPer = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_Edit_RemoveItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Edit_RemovePP = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Tools = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Tools_ViewSched = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_Tools_CompareTenderSums = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_Tools_LaunchQUAVOVEX_Building = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Tools_LaunchQUAVOVEX_CA = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Tools_LaunchQUAVOVEX_ES = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Tools_LaunchQUAVOVEX_Land = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Tools_LaunchQUAVOVEX_Persp = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Tools_LaunchQUAVOVEX_Sched = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCheckForUpdates = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Help = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Help_LaunchHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_Help_LaunchQUAVOVEXWeb = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Help_LaunchSoftSupp = New System.Windows.Forms.ToolStripMenuItem
        Me.tsm_Help_LaunchFeedback = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.tsm_Help_AboutCosting = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsb_New = New System.Windows.Forms.ToolStripButton
        Me.tsb_CreateNew = New System.Windows.Forms.ToolStripButton
        Me.tsb_Open = New System.Windows.Forms.ToolStripButton
        Me.tsb_Save = New System.Windows.Forms.ToolStripButton
        Me.tsb_print = New System.Windows.Forms.ToolStripButton
        Me.tsb_Export = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.tsb_SendTo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.tsb_LaunchQUAVOVEXBuilding = New System.Windows.Forms.ToolStripButton
        Me.tsb_LaunchNBSCA = New System.Windows.Forms.ToolStripButton
        Me.tsb_LaunchNBSES = New System.Windows.Forms.ToolStripButton
        Me.tsb_LaunchQUAVOVEXLand = New System.Windows.Forms.ToolStripButton
        Me.tsb_LaunchQUAVOVEXPersp = New System.Windows.Forms.ToolStripButton
        Me.tsb_LaunchQUAVOVEXSched = New System.Windows.Forms.ToolStripButton
        Me.wbSpreadSheet = New System.Windows.Forms.WebBrowser
        Me.wbStartUp = New System.Windows.Forms.WebBrowser
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.cmsSched = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cms_Cut = New System.Windows.Forms.ToolStripMenuItem
        Me.cms_Copy = New System.Windows.Forms.ToolStripMenuItem
        Me.cms_Paste = New System.Windows.Forms.ToolStripMenuItem
        Me.sepRightClick = New System.Windows.Forms.ToolStripSeparator
        Me.cms_Remove = New System.Windows.Forms.ToolStripMenuItem
        Me.cms_RemovePP = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsSpec = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiAddContractItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.tsmiMoveUp = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiMoveDown = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.tsmiDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiEditItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.cmsSched.SuspendLayout()
        Me.cmsSpec.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm_File, Me.tsm_Edit, Me.tsm_Tools, Me.tsm_Help})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(563, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'tsm_File
        '
        Me.tsm_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm_File_New, Me.tsm_File_Open, Me.tsm_File_Close, Me.ToolStripSeparator1, Me.tsm_File_Save, Me.tsm_File_SaveAs, Me.ToolStripSeparator2, Me.tsm_File_Export, Me.tsm_File_Print, Me.ToolStripSeparator3, Me.tsm_File_SendTo, Me.ToolStripSeparator4, Me.tsm_File_RecentFiles, Me.ToolStripSeparator_Exit, Me.tsm_File_Exit})
        Me.tsm_File.Name = "tsm_File"
        Me.tsm_File.Size = New System.Drawing.Size(35, 20)
        Me.tsm_File.Text = "&File"
        '
        'tsm_File_New
        '
        Me.tsm_File_New.Image = CType(resources.GetObject("tsm_File_New.Image"), System.Drawing.Image)
        Me.tsm_File_New.Name = "tsm_File_New"
        Me.tsm_File_New.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_New.Text = "&New..."
        '
        'tsm_File_Open
        '
        Me.tsm_File_Open.Image = CType(resources.GetObject("tsm_File_Open.Image"), System.Drawing.Image)
        Me.tsm_File_Open.Name = "tsm_File_Open"
        Me.tsm_File_Open.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_Open.Text = "&Open"
        '
        'tsm_File_Close
        '
        Me.tsm_File_Close.Enabled = False
        Me.tsm_File_Close.Name = "tsm_File_Close"
        Me.tsm_File_Close.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_Close.Text = "&Close"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(133, 6)
        '
        'tsm_File_Save
        '
        Me.tsm_File_Save.Enabled = False
        Me.tsm_File_Save.Image = CType(resources.GetObject("tsm_File_Save.Image"), System.Drawing.Image)
        Me.tsm_File_Save.Name = "tsm_File_Save"
        Me.tsm_File_Save.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.tsm_File_Save.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_Save.Text = "&Save"
        '
        'tsm_File_SaveAs
        '
        Me.tsm_File_SaveAs.Enabled = False
        Me.tsm_File_SaveAs.Name = "tsm_File_SaveAs"
        Me.tsm_File_SaveAs.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_SaveAs.Text = "Save As..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(133, 6)
        '
        'tsm_File_Export
        '
        Me.tsm_File_Export.Enabled = False
        Me.tsm_File_Export.Name = "tsm_File_Export"
        Me.tsm_File_Export.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_Export.Text = "Export..."
        '
        'tsm_File_Print
        '
        Me.tsm_File_Print.Enabled = False
        Me.tsm_File_Print.Image = CType(resources.GetObject("tsm_File_Print.Image"), System.Drawing.Image)
        Me.tsm_File_Print.Name = "tsm_File_Print"
        Me.tsm_File_Print.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_Print.Text = "Print..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(133, 6)
        '
        'tsm_File_SendTo
        '
        Me.tsm_File_SendTo.Enabled = False
        Me.tsm_File_SendTo.Image = CType(resources.GetObject("tsm_File_SendTo.Image"), System.Drawing.Image)
        Me.tsm_File_SendTo.Name = "tsm_File_SendTo"
        Me.tsm_File_SendTo.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_SendTo.Text = "Send to..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(133, 6)
        '
        'tsm_File_RecentFiles
        '
        Me.tsm_File_RecentFiles.Name = "tsm_File_RecentFiles"
        Me.tsm_File_RecentFiles.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_RecentFiles.Text = "Recent files"
        '
        'ToolStripSeparator_Exit
        '
        Me.ToolStripSeparator_Exit.Name = "ToolStripSeparator_Exit"
        Me.ToolStripSeparator_Exit.Size = New System.Drawing.Size(133, 6)
        '
        'tsm_File_Exit
        '
        Me.tsm_File_Exit.Name = "tsm_File_Exit"
        Me.tsm_File_Exit.Size = New System.Drawing.Size(136, 22)
        Me.tsm_File_Exit.Text = "&Exit"
        '
        'tsm_Edit
        '
        Me.tsm_Edit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm_Edit_Undo, Me.tsm_Edit_Cut, Me.tsm_Edit_Copy, Me.tsm_Edit_Paste, Me.ToolStripSeparator7, Me.mnuEditInlineToolbar, Me.ToolStripSeparator_Add, Me.tsm_Edit_InsInstrItem, Me.tsm_Edit_InsertAddPay, Me.ToolStripSeparator6, Me.tsm_Edit_InsertProgPer, Me.ToolStripSeparator8, Me.tsm_Edit_RemoveItem, Me.tsm_Edit_RemovePP})
        Me.tsm_Edit.Name = "tsm_Edit"
        Me.tsm_Edit.Size = New System.Drawing.Size(37, 20)
        Me.tsm_Edit.Text = "&Edit"
        '
        'tsm_Edit_Undo
        '
        Me.tsm_Edit_Undo.Image = CType(resources.GetObject("tsm_Edit_Undo.Image"), System.Drawing.Image)
        Me.tsm_Edit_Undo.Name = "tsm_Edit_Undo"
        Me.tsm_Edit_Undo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.tsm_Edit_Undo.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_Undo.Text = "Undo"
        Me.tsm_Edit_Undo.Visible = False
        '
        'tsm_Edit_Cut
        '
        Me.tsm_Edit_Cut.Enabled = False
        Me.tsm_Edit_Cut.Image = CType(resources.GetObject("tsm_Edit_Cut.Image"), System.Drawing.Image)
        Me.tsm_Edit_Cut.Name = "tsm_Edit_Cut"
        Me.tsm_Edit_Cut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.tsm_Edit_Cut.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_Cut.Text = "Cut"
        '
        'tsm_Edit_Copy
        '
        Me.tsm_Edit_Copy.Enabled = False
        Me.tsm_Edit_Copy.Image = CType(resources.GetObject("tsm_Edit_Copy.Image"), System.Drawing.Image)
        Me.tsm_Edit_Copy.Name = "tsm_Edit_Copy"
        Me.tsm_Edit_Copy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.tsm_Edit_Copy.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_Copy.Text = "Copy"
        '
        'tsm_Edit_Paste
        '
        Me.tsm_Edit_Paste.Enabled = False
        Me.tsm_Edit_Paste.Image = CType(resources.GetObject("tsm_Edit_Paste.Image"), System.Drawing.Image)
        Me.tsm_Edit_Paste.Name = "tsm_Edit_Paste"
        Me.tsm_Edit_Paste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.tsm_Edit_Paste.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_Paste.Text = "Paste"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(200, 6)
        '
        'mnuEditInlineToolbar
        '
        Me.mnuEditInlineToolbar.CheckOnClick = True
        Me.mnuEditInlineToolbar.Name = "mnuEditInlineToolbar"
        Me.mnuEditInlineToolbar.Size = New System.Drawing.Size(203, 22)
        Me.mnuEditInlineToolbar.Text = "Inline Toolbar"
        '
        'ToolStripSeparator_Add
        '
        Me.ToolStripSeparator_Add.Name = "ToolStripSeparator_Add"
        Me.ToolStripSeparator_Add.Size = New System.Drawing.Size(200, 6)
        '
        'tsm_Edit_InsInstrItem
        '
        Me.tsm_Edit_InsInstrItem.Enabled = False
        Me.tsm_Edit_InsInstrItem.Name = "tsm_Edit_InsInstrItem"
        Me.tsm_Edit_InsInstrItem.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_InsInstrItem.Text = "Add an Instruction Item"
        '
        'tsm_Edit_InsertAddPay
        '
        Me.tsm_Edit_InsertAddPay.Enabled = False
        Me.tsm_Edit_InsertAddPay.Name = "tsm_Edit_InsertAddPay"
        Me.tsm_Edit_InsertAddPay.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_InsertAddPay.Text = "Add an Additional Payment"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(200, 6)
        '
        'tsm_Edit_InsertProgPer
        '
        Me.tsm_Edit_InsertProgPer.Enabled = False
        Me.tsm_Edit_InsertProgPer.Name = "tsm_Edit_InsertProgPer"
        Me.tsm_Edit_InsertProgPer.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_InsertProgPer.Text = "Add a Progress Period"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(200, 6)
        '
        'tsm_Edit_RemoveItem
        '
        Me.tsm_Edit_RemoveItem.Enabled = False
        Me.tsm_Edit_RemoveItem.Name = "tsm_Edit_RemoveItem"
        Me.tsm_Edit_RemoveItem.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_RemoveItem.Text = "Remove Item"
        '
        'tsm_Edit_RemovePP
        '
        Me.tsm_Edit_RemovePP.Enabled = False
        Me.tsm_Edit_RemovePP.Name = "tsm_Edit_RemovePP"
        Me.tsm_Edit_RemovePP.Size = New System.Drawing.Size(203, 22)
        Me.tsm_Edit_RemovePP.Text = "Remove Progress Period"
        '
        'tsm_Tools
        '
        Me.tsm_Tools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm_Tools_ViewSched, Me.ToolStripSeparator15, Me.tsm_Tools_CompareTenderSums, Me.ToolStripSeparator9, Me.tsm_Tools_LaunchQUAVOVEX_Building, Me.tsm_Tools_LaunchQUAVOVEX_CA, Me.tsm_Tools_LaunchQUAVOVEX_ES, Me.tsm_Tools_LaunchQUAVOVEX_Land, Me.tsm_Tools_LaunchQUAVOVEX_Persp, Me.tsm_Tools_LaunchQUAVOVEX_Sched, Me.ToolStripMenuItem1, Me.mnuCheckForUpdates, Me.mnuOptions})
        Me.tsm_Tools.Name = "tsm_Tools"
        Me.tsm_Tools.Size = New System.Drawing.Size(44, 20)
        Me.tsm_Tools.Text = "&Tools"
        '
        'tsm_Tools_ViewSched
        '
        Me.tsm_Tools_ViewSched.Enabled = False
        Me.tsm_Tools_ViewSched.Name = "tsm_Tools_ViewSched"
        Me.tsm_Tools_ViewSched.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_ViewSched.Text = "Launch Schedule Of Work"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(239, 6)
        '
        'tsm_Tools_CompareTenderSums
        '
        Me.tsm_Tools_CompareTenderSums.Name = "tsm_Tools_CompareTenderSums"
        Me.tsm_Tools_CompareTenderSums.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_CompareTenderSums.Text = "Compare Tender Sums..."
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(239, 6)
        '
        'tsm_Tools_LaunchQUAVOVEX_Building
        '
        Me.tsm_Tools_LaunchQUAVOVEX_Building.Image = CType(resources.GetObject("tsm_Tools_LaunchQUAVOVEX_Building.Image"), System.Drawing.Image)
        Me.tsm_Tools_LaunchQUAVOVEX_Building.Name = "tsm_Tools_LaunchQUAVOVEX_Building"
        Me.tsm_Tools_LaunchQUAVOVEX_Building.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_LaunchQUAVOVEX_Building.Text = "Launch QUAVOVEX Building"
        '
        'tsm_Tools_LaunchQUAVOVEX_CA
        '
        Me.tsm_Tools_LaunchQUAVOVEX_CA.Image = CType(resources.GetObject("tsm_Tools_LaunchQUAVOVEX_CA.Image"), System.Drawing.Image)
        Me.tsm_Tools_LaunchQUAVOVEX_CA.Name = "tsm_Tools_LaunchQUAVOVEX_CA"
        Me.tsm_Tools_LaunchQUAVOVEX_CA.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_LaunchQUAVOVEX_CA.Text = "Launch QUAVOVEX Contract Administrator"
        '
        'tsm_Tools_LaunchQUAVOVEX_ES
        '
        Me.tsm_Tools_LaunchQUAVOVEX_ES.Image = CType(resources.GetObject("tsm_Tools_LaunchQUAVOVEX_ES.Image"), System.Drawing.Image)
        Me.tsm_Tools_LaunchQUAVOVEX_ES.Name = "tsm_Tools_LaunchQUAVOVEX_ES"
        Me.tsm_Tools_LaunchQUAVOVEX_ES.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_LaunchQUAVOVEX_ES.Text = "Launch QUAVOVEX Engineering Services"
        '
        'tsm_Tools_LaunchQUAVOVEX_Land
        '
        Me.tsm_Tools_LaunchQUAVOVEX_Land.Image = CType(resources.GetObject("tsm_Tools_LaunchQUAVOVEX_Land.Image"), System.Drawing.Image)
        Me.tsm_Tools_LaunchQUAVOVEX_Land.Name = "tsm_Tools_LaunchQUAVOVEX_Land"
        Me.tsm_Tools_LaunchQUAVOVEX_Land.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_LaunchQUAVOVEX_Land.Text = "Launch QUAVOVEX Landscape"
        '
        'tsm_Tools_LaunchQUAVOVEX_Persp
        '
        Me.tsm_Tools_LaunchQUAVOVEX_Persp.Image = CType(resources.GetObject("tsm_Tools_LaunchQUAVOVEX_Persp.Image"), System.Drawing.Image)
        Me.tsm_Tools_LaunchQUAVOVEX_Persp.Name = "tsm_Tools_LaunchQUAVOVEX_Persp"
        Me.tsm_Tools_LaunchQUAVOVEX_Persp.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_LaunchQUAVOVEX_Persp.Text = "Launch QUAVOVEX Perspective"
        Me.tsm_Tools_LaunchQUAVOVEX_Persp.Visible = False
        '
        'tsm_Tools_LaunchQUAVOVEX_Sched
        '
        Me.tsm_Tools_LaunchQUAVOVEX_Sched.Image = CType(resources.GetObject("tsm_Tools_LaunchQUAVOVEX_Sched.Image"), System.Drawing.Image)
        Me.tsm_Tools_LaunchQUAVOVEX_Sched.Name = "tsm_Tools_LaunchQUAVOVEX_Sched"
        Me.tsm_Tools_LaunchQUAVOVEX_Sched.Size = New System.Drawing.Size(242, 22)
        Me.tsm_Tools_LaunchQUAVOVEX_Sched.Text = "Launch QUAVOVEX Scheduler"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(239, 6)
        '
        'mnuCheckForUpdates
        '
        Me.mnuCheckForUpdates.Name = "mnuCheckForUpdates"
        Me.mnuCheckForUpdates.Size = New System.Drawing.Size(242, 22)
        Me.mnuCheckForUpdates.Text = "Check for updates..."
        '
        'mnuOptions
        '
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(242, 22)
        Me.mnuOptions.Text = "Options"
        '
        'tsm_Help
        '
        Me.tsm_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm_Help_LaunchHelp, Me.ToolStripSeparator10, Me.tsm_Help_LaunchQUAVOVEXWeb, Me.tsm_Help_LaunchSoftSupp, Me.tsm_Help_LaunchFeedback, Me.ToolStripSeparator11, Me.tsm_Help_AboutCosting})
        Me.tsm_Help.Name = "tsm_Help"
        Me.tsm_Help.Size = New System.Drawing.Size(40, 20)
        Me.tsm_Help.Text = "&Help"
        '
        'tsm_Help_LaunchHelp
        '
        Me.tsm_Help_LaunchHelp.Image = CType(resources.GetObject("tsm_Help_LaunchHelp.Image"), System.Drawing.Image)
        Me.tsm_Help_LaunchHelp.Name = "tsm_Help_LaunchHelp"
        Me.tsm_Help_LaunchHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.tsm_Help_LaunchHelp.Size = New System.Drawing.Size(238, 22)
        Me.tsm_Help_LaunchHelp.Text = "&Help Topics..."
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(235, 6)
        Me.ToolStripSeparator10.Visible = False
        '
        'tsm_Help_LaunchQUAVOVEXWeb
        '
        Me.tsm_Help_LaunchQUAVOVEXWeb.Name = "tsm_Help_LaunchQUAVOVEXWeb"
        Me.tsm_Help_LaunchQUAVOVEXWeb.Size = New System.Drawing.Size(238, 22)
        Me.tsm_Help_LaunchQUAVOVEXWeb.Text = "www.software-vendor.example"
        Me.tsm_Help_LaunchQUAVOVEXWeb.Visible = False
        '
        'tsm_Help_LaunchSoftSupp
        '
        Me.tsm_Help_LaunchSoftSupp.Name = "tsm_Help_LaunchSoftSupp"
        Me.tsm_Help_LaunchSoftSupp.Size = New System.Drawing.Size(238, 22)
        Me.tsm_Help_LaunchSoftSupp.Text = "Visit Software Support Home Page"
        Me.tsm_Help_LaunchSoftSupp.Visible = False
        '
        'tsm_Help_LaunchFeedback
        '
        Me.tsm_Help_LaunchFeedback.Name = "tsm_Help_LaunchFeedback"
        Me.tsm_Help_LaunchFeedback.Size = New System.Drawing.Size(238, 22)
        Me.tsm_Help_LaunchFeedback.Text = "Send Feedback..."
        Me.tsm_Help_LaunchFeedback.Visible = False
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(235, 6)
        '
        'tsm_Help_AboutCosting
        '
        Me.tsm_Help_AboutCosting.Name = "tsm_Help_AboutCosting"
        Me.tsm_Help_AboutCosting.Size = New System.Drawing.Size(238, 22)
        Me.tsm_Help_AboutCosting.Text = "About Cost Tracking"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsb_New, Me.tsb_CreateNew, Me.tsb_Open, Me.tsb_Save, Me.tsb_print, Me.tsb_Export, Me.ToolStripSeparator12, Me.tsb_SendTo, Me.ToolStripSeparator13, Me.tsb_LaunchQUAVOVEXBuilding, Me.tsb_LaunchNBSCA, Me.tsb_LaunchNBSES, Me.tsb_LaunchQUAVOVEXLand, Me.tsb_LaunchQUAVOVEXPersp, Me.tsb_LaunchQUAVOVEXSched})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(563, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsb_New
        '
        Me.tsb_New.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_New.Image = CType(resources.GetObject("tsb_New.Image"), System.Drawing.Image)
        Me.tsb_New.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_New.Name = "tsb_New"
        Me.tsb_New.Size = New System.Drawing.Size(23, 22)
        Me.tsb_New.Text = "New spreadsheet"
        '
        'tsb_CreateNew
        '
        Me.tsb_CreateNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_CreateNew.Image = CType(resources.GetObject("tsb_CreateNew.Image"), System.Drawing.Image)
        Me.tsb_CreateNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_CreateNew.Name = "tsb_CreateNew"
        Me.tsb_CreateNew.Size = New System.Drawing.Size(23, 22)
        Me.tsb_CreateNew.Text = "New spreadsheet from a list of items"
        '
        'tsb_Open
        '
        Me.tsb_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_Open.Image = CType(resources.GetObject("tsb_Open.Image"), System.Drawing.Image)
        Me.tsb_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_Open.Name = "tsb_Open"
        Me.tsb_Open.Size = New System.Drawing.Size(23, 22)
        Me.tsb_Open.Text = "Open spreadsheet"
        '
        'tsb_Save
        '
        Me.tsb_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_Save.Image = CType(resources.GetObject("tsb_Save.Image"), System.Drawing.Image)
        Me.tsb_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_Save.Name = "tsb_Save"
        Me.tsb_Save.Size = New System.Drawing.Size(23, 22)
        Me.tsb_Save.Text = "Save spreadsheet"
        '
        'tsb_print
        '
        Me.tsb_print.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_print.Image = CType(resources.GetObject("tsb_print.Image"), System.Drawing.Image)
        Me.tsb_print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_print.Name = "tsb_print"
        Me.tsb_print.Size = New System.Drawing.Size(23, 22)
        Me.tsb_print.Text = "Print"
        '
        'tsb_Export
        '
        Me.tsb_Export.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_Export.Image = CType(resources.GetObject("tsb_Export.Image"), System.Drawing.Image)
        Me.tsb_Export.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_Export.Name = "tsb_Export"
        Me.tsb_Export.Size = New System.Drawing.Size(23, 22)
        Me.tsb_Export.Text = "Export to CSV"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 25)
        '
        'tsb_SendTo
        '
        Me.tsb_SendTo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_SendTo.Image = CType(resources.GetObject("tsb_SendTo.Image"), System.Drawing.Image)
        Me.tsb_SendTo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_SendTo.Name = "tsb_SendTo"
        Me.tsb_SendTo.Size = New System.Drawing.Size(23, 22)
        Me.tsb_SendTo.Text = "Send to"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 25)
        '
        'tsb_LaunchQUAVOVEXBuilding
        '
        Me.tsb_LaunchQUAVOVEXBuilding.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_LaunchQUAVOVEXBuilding.Image = CType(resources.GetObject("tsb_LaunchQUAVOVEXBuilding.Image"), System.Drawing.Image)
        Me.tsb_LaunchQUAVOVEXBuilding.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_LaunchQUAVOVEXBuilding.Name = "tsb_LaunchQUAVOVEXBuilding"
        Me.tsb_LaunchQUAVOVEXBuilding.Size = New System.Drawing.Size(23, 22)
        Me.tsb_LaunchQUAVOVEXBuilding.Text = "Launch QUAVOVEX Building"
        '
        'tsb_LaunchNBSCA
        '
        Me.tsb_LaunchNBSCA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_LaunchNBSCA.Image = CType(resources.GetObject("tsb_LaunchNBSCA.Image"), System.Drawing.Image)
        Me.tsb_LaunchNBSCA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_LaunchNBSCA.Name = "tsb_LaunchNBSCA"
        Me.tsb_LaunchNBSCA.Size = New System.Drawing.Size(23, 22)
        Me.tsb_LaunchNBSCA.Text = "Launch QUAVOVEX Contract Administrator"
        '
        'tsb_LaunchNBSES
        '
        Me.tsb_LaunchNBSES.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_LaunchNBSES.Image = CType(resources.GetObject("tsb_LaunchNBSES.Image"), System.Drawing.Image)
        Me.tsb_LaunchNBSES.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_LaunchNBSES.Name = "tsb_LaunchNBSES"
        Me.tsb_LaunchNBSES.Size = New System.Drawing.Size(23, 22)
        Me.tsb_LaunchNBSES.Text = "Launch QUAVOVEX Engineering Services"
        '
        'tsb_LaunchQUAVOVEXLand
        '
        Me.tsb_LaunchQUAVOVEXLand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_LaunchQUAVOVEXLand.Image = CType(resources.GetObject("tsb_LaunchQUAVOVEXLand.Image"), System.Drawing.Image)
        Me.tsb_LaunchQUAVOVEXLand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_LaunchQUAVOVEXLand.Name = "tsb_LaunchQUAVOVEXLand"
        Me.tsb_LaunchQUAVOVEXLand.Size = New System.Drawing.Size(23, 22)
        Me.tsb_LaunchQUAVOVEXLand.Text = "Launch QUAVOVEX Landscape"
        '
        'tsb_LaunchQUAVOVEXPersp
        '
        Me.tsb_LaunchQUAVOVEXPersp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_LaunchQUAVOVEXPersp.Image = CType(resources.GetObject("tsb_LaunchQUAVOVEXPersp.Image"), System.Drawing.Image)
        Me.tsb_LaunchQUAVOVEXPersp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_LaunchQUAVOVEXPersp.Name = "tsb_LaunchQUAVOVEXPersp"
        Me.tsb_LaunchQUAVOVEXPersp.Size = New System.Drawing.Size(23, 22)
        Me.tsb_LaunchQUAVOVEXPersp.Text = "Launch QUAVOVEX Perspective"
        Me.tsb_LaunchQUAVOVEXPersp.Visible = False
        '
        'tsb_LaunchQUAVOVEXSched
        '
        Me.tsb_LaunchQUAVOVEXSched.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsb_LaunchQUAVOVEXSched.Image = CType(resources.GetObject("tsb_LaunchQUAVOVEXSched.Image"), System.Drawing.Image)
        Me.tsb_LaunchQUAVOVEXSched.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_LaunchQUAVOVEXSched.Name = "tsb_LaunchQUAVOVEXSched"
        Me.tsb_LaunchQUAVOVEXSched.Size = New System.Drawing.Size(23, 22)
        Me.tsb_LaunchQUAVOVEXSched.Text = "Launch QUAVOVEX Scheduler"
        '
        'wbSpreadSheet
        '
        Me.wbSpreadSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbSpreadSheet.IsWebBrowserContextMenuEnabled = False
        Me.wbSpreadSheet.Location = New System.Drawing.Point(0, 49)
        Me.wbSpreadSheet.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbSpreadSheet.Name = "wbSpreadSheet"
        Me.wbSpreadSheet.Size = New System.Drawing.Size(563, 437)
        Me.wbSpreadSheet.TabIndex = 4
        Me.wbSpreadSheet.WebBrowserShortcutsEnabled = False
        '
        'wbStartUp
        '
        Me.wbStartUp.AllowWebBrowserDrop = False
        Me.wbStartUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbStartUp.IsWebBrowserContextMenuEnabled = False
        Me.wbStartUp.Location = New System.Drawing.Point(0, 49)
        Me.wbStartUp.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbStartUp.Name = "wbStartUp"
        Me.wbStartUp.ScriptErrorsSuppressed = True
        Me.wbStartUp.ScrollBarsEnabled = False
        Me.wbStartUp.Size = New System.Drawing.Size(563, 437)
        Me.wbStartUp.TabIndex = 3
        Me.wbStartUp.WebBrowserShortcutsEnabled = False
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Title = "Save As"
        '
        'cmsSched
        '
        Me.cmsSched.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cms_Cut, Me.cms_Copy, Me.cms_Paste, Me.sepRightClick, Me.cms_Remove, Me.cms_RemovePP})
        Me.cmsSched.Name = "ContextMenuStrip1"
        Me.cmsSched.Size = New System.Drawing.Size(205, 120)
        '
        'cms_Cut
        '
        Me.cms_Cut.Enabled = False
        Me.cms_Cut.Image = CType(resources.GetObject("cms_Cut.Image"), System.Drawing.Image)
        Me.cms_Cut.Name = "cms_Cut"
        Me.cms_Cut.Size = New System.Drawing.Size(204, 22)
        Me.cms_Cut.Text = "Cut"
        '
        'cms_Copy
        '
        Me.cms_Copy.Enabled = False
        Me.cms_Copy.Image = CType(resources.GetObject("cms_Copy.Image"), System.Drawing.Image)
        Me.cms_Copy.Name = "cms_Copy"
        Me.cms_Copy.Size = New System.Drawing.Size(204, 22)
        Me.cms_Copy.Text = "Copy"
        '
        'cms_Paste
        '
        Me.cms_Paste.Enabled = False
        Me.cms_Paste.Image = CType(resources.GetObject("cms_Paste.Image"), System.Drawing.Image)
        Me.cms_Paste.Name = "cms_Paste"
        Me.cms_Paste.Size = New System.Drawing.Size(204, 22)
        Me.cms_Paste.Text = "Paste"
        '
        'sepRightClick
        '
        Me.sepRightClick.Name = "sepRightClick"
        Me.sepRightClick.Size = New System.Drawing.Size(201, 6)
        '
        'cms_Remove
        '
        Me.cms_Remove.Enabled = False
        Me.cms_Remove.Name = "cms_Remove"
        Me.cms_Remove.Size = New System.Drawing.Size(204, 22)
        Me.cms_Remove.Text = "Remove Instruction Item"
        '
        'cms_RemovePP
        '
        Me.cms_RemovePP.Enabled = False
        Me.cms_RemovePP.Name = "cms_RemovePP"
        Me.cms_RemovePP.Size = New System.Drawing.Size(204, 22)
        Me.cms_RemovePP.Text = "Remove Progress Period"
        '
        'cmsSpec
        '
        Me.cmsSpec.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiAddContractItem, Me.ToolStripSeparator5, Me.tsmiMoveUp, Me.tsmiMoveDown, Me.ToolStripMenuItem6, Me.tsmiDelete, Me.tsmiEditItem})
        Me.cmsSpec.Name = "ContextMenuStrip1"
        Me.cmsSpec.Size = New System.Drawing.Size(173, 126)
        '
        'tsmiAddContractItem
        '
        Me.tsmiAddContractItem.Image = CType(resources.GetObject("tsmiAddContractItem.Image"), System.Drawing.Image)
        Me.tsmiAddContractItem.Name = "tsmiAddContractItem"
        Me.tsmiAddContractItem.Size = New System.Drawing.Size(172, 22)
        Me.tsmiAddContractItem.Text = "Add Contract Item"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(169, 6)
        '
        'tsmiMoveUp
        '
        Me.tsmiMoveUp.Image = CType(resources.GetObject("tsmiMoveUp.Image"), System.Drawing.Image)
        Me.tsmiMoveUp.Name = "tsmiMoveUp"
        Me.tsmiMoveUp.Size = New System.Drawing.Size(172, 22)
        Me.tsmiMoveUp.Text = "Move Up"
        '
        'tsmiMoveDown
        '
        Me.tsmiMoveDown.Image = CType(resources.GetObject("tsmiMoveDown.Image"), System.Drawing.Image)
        Me.tsmiMoveDown.Name = "tsmiMoveDown"
        Me.tsmiMoveDown.Size = New System.Drawing.Size(172, 22)
        Me.tsmiMoveDown.Text = "Move Down"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(169, 6)
        '
        'tsmiDelete
        '
        Me.tsmiDelete.Image = CType(resources.GetObject("tsmiDelete.Image"), System.Drawing.Image)
        Me.tsmiDelete.Name = "tsmiDelete"
        Me.tsmiDelete.Size = New System.Drawing.Size(172, 22)
        Me.tsmiDelete.Text = "Delete"
        '
        'tsmiEditItem
        '
        Me.tsmiEditItem.Image = CType(resources.GetObject("tsmiEditItem.Image"), System.Drawing.Image)
        Me.tsmiEditItem.Name = "tsmiEditItem"
        Me.tsmiEditItem.Size = New System.Drawing.Size(172, 22)
        Me.tsmiEditItem.Text = "Edit Item"
        '
        'ucMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.wbStartUp)
        Me.Controls.Add(Me.wbSpreadSheet)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "ucMain"
        Me.Size = New System.Drawing.Size(563, 486)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.cmsSched.ResumeLayout(False)
        Me.cmsSpec.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tsm_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_File_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_File_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_File_Close As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_File_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsb_New As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Open As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_CreateNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Export As System.Windows.Forms.ToolStripButton
    Friend WithEvents wbSpreadSheet As System.Windows.Forms.WebBrowser
    Friend WithEvents wbStartUp As System.Windows.Forms.WebBrowser
    Friend WithEvents tsm_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_File_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_File_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_File_Export As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_File_Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_File_SendTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_File_RecentFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator_Exit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_Edit_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Edit_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Edit_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Edit_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator_Add As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_Edit_InsInstrItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Edit_InsertProgPer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Edit_InsertAddPay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_Edit_RemoveItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools_ViewSched As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_Help_LaunchHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_Help_LaunchQUAVOVEXWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Help_LaunchSoftSupp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Help_LaunchFeedback As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_Help_AboutCosting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tsb_Save As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_print As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_SendTo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_LaunchNBSCA As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_LaunchQUAVOVEXPersp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_LaunchQUAVOVEXSched As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmsSched As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cms_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cms_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cms_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepRightClick As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cms_Remove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsm_Tools_CompareTenderSums As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cms_RemovePP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Edit_RemovePP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsSpec As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiAddContractItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiEditItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditInlineToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools_LaunchQUAVOVEX_Sched As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools_LaunchQUAVOVEX_Persp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools_LaunchQUAVOVEX_CA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools_LaunchQUAVOVEX_Building As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools_LaunchQUAVOVEX_ES As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsm_Tools_LaunchQUAVOVEX_Land As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsb_LaunchQUAVOVEXBuilding As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_LaunchNBSES As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_LaunchQUAVOVEXLand As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCheckForUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem

End Class
