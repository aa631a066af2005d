' Shows a built report in an ActiveReports viewer and adds its own Export, Print and Close toolbar
' buttons. Clicks on those buttons are routed by tool Id in the ToolClick handler. The constructor
' stores the report, workspace, specification, print options and selected sections and schedules,
' sets the title, and restores the window's size and position from the current user's registry,
' which OnClosing writes back. Export saves the viewed document to PDF, RTF, text or Excel, while
' specification exports run through a clsSpecExporter whose events drive a progress form with a
' Cancel button. When schedules are given, they are exported or printed as Excel files after the
' main document.
Imports DataDynamics.ActiveReports.Export

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.Win32
Imports System.Text

Imports MelreRix
Imports MelreRix.modPublicValues


Public Class frmPreview

    Private m_objSpecification As SpecData2.Specification
    ''' <summary>
    ''' Optional schedules, held as clsItemDetails items that carry GroupKey and SectionKey; it is
    ''' Nothing when the caller passed none, and every schedule path checks for that before use.
    ''' </summary>
    Private m_colSelectedSchedules As Collection

    Private m_objPrintOptions As clsPrintOptions
    Private m_objMainReport As arMainReport
    Private m_objWorkspace As SpecData2.Workspace
    ''' <summary>
    ''' Sections that are copied into an ArrayList and handed to the specification exporter and the
    ''' other exporters.
    ''' </summary>
    Private m_colSelectedSections As Collection

    ''' <summary>
    ''' Registry key path for the window settings. It is built in LoadSettings from
    ''' ServiceLevelName, so it stays unset until LoadSettings runs, and SaveSettings relies on that
    ''' having happened.
    ''' </summary>
    Dim REGLOC_DISPLAY_SETTINGS As String


    ''' <summary>
    ''' Value names stored under REGLOC_DISPLAY_SETTINGS for the preview window's state and bounds.
    ''' </summary>
    Friend Const REGNAME_PRINT_PREVIEW_WINDOW_STATE As String = "PrintPreviewWindowState"
    Friend Const REGNAME_PRINT_PREVIEW_WINDOW_TOP As String = "PrintPreviewWindowTop"
    Friend Const REGNAME_PRINT_PREVIEW_WINDOW_LEFT As String = "PrintPreviewWindowLeft"
    Friend Const REGNAME_PRINT_PREVIEW_WINDOW_HEIGHT As String = "PrintPreviewWindowHeight"
    Friend Const REGNAME_PRINT_PREVIEW_WINDOW_WIDTH As String = "PrintPreviewWindowWidth"

    ''' <summary>
    ''' Declared WithEvents so the ExportStarted, InitialiseProgressBar, ReportProgress and
    ''' ExportFinished handlers below attach to whichever exporter is assigned here.
    ''' </summary>
    Private WithEvents m_objSpecExporter As clsSpecExporter
    Private m_bCancelOperation As Boolean
    ''' <summary>
    ''' Progress form created on ExportStarted and closed on cancel or on ExportFinished.
    ''' </summary>
    Private m_frmProgress As frmProgressBar
    Declare Function GetForegroundWindow Lib "user32" () As Long
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long
    Declare Function AttachThreadInput Lib "user32" (ByVal idAttach As Long, ByVal idAttachTo As Long, ByVal fAttach As Long) As Long
    Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Long, ByVal lpdwProcessId As Long) As Long
    Declare Function GetCurrentThreadId Lib "kernel32" () As Long

#Region "Entry point"
    ''' <summary>
    ''' Designer setup must come first, because InitializeCustom assigns the report to
    ''' arvDocumentViewer, which InitializeComponent creates.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByVal objMainReport As arMainReport, _
   ByVal objWorkspace As SpecData2.Workspace, _
   ByRef objSpecification As SpecData2.Specification, _
   ByVal objPrintOptions As clsPrintOptions, _
   ByVal colSelectedSections As Collection, _
   Optional ByVal colSelectedSchedules As Collection = Nothing)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitializeCustom(objMainReport, objWorkspace, objSpecification, objPrintOptions, colSelectedSections, colSelectedSchedules)

    End Sub
#End Region


#Region "Private methods"
    ''' <summary>
    ''' Stores the arguments for the later handlers, shows the report's document in the viewer,
    ''' titles the form and restores window placement. SetFormTitle reads m_objPrintOptions, so the
    ''' fields are set before it is called.
    ''' </summary>
    Private Sub InitializeCustom(ByVal objMainReport As arMainReport, _
                                ByVal objWorkspace As SpecData2.Workspace, _
                                ByRef objSpecification As SpecData2.Specification, _
                                ByVal objPrintOptions As clsPrintOptions, _
                                ByVal colSelectedSections As Collection, _
                                Optional ByVal colSelectedSchedules As Collection = Nothing)


        arvDocumentViewer.Document = objMainReport.Document
        m_objWorkspace = objWorkspace
        m_objMainReport = objMainReport
        m_objSpecification = objSpecification
        m_colSelectedSections = colSelectedSections
        m_colSelectedSchedules = colSelectedSchedules
        m_objPrintOptions = objPrintOptions

        Call SetFormTitle(m_objSpecification.Title)


        ' For this application type the form is placed manually and LoadSettings is told not to
        ' centre it, so it opens at the stored Left/Top or at the form's own Location.
        If ApplicationType = ProductType.EstimateMaster_Edition Then
            Me.StartPosition = FormStartPosition.Manual
            Call LoadSettings(True)
        Else
            Call LoadSettings()
        End If

        If m_objMainReport IsNot Nothing Then
            m_objMainReport.SetLicense(GetArWebKey())
        End If
        
    End Sub

    ''' <summary>
    ''' Reads each value into iTemp and treats 0 as not stored: width and height then fall back to
    ''' 928 by 640, and a left or top of 0 is ignored.
    ''' </summary>
    Private Sub LoadSettings(Optional ByVal bForceDontCentreToParent As Boolean = False)

        REGLOC_DISPLAY_SETTINGS = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\" & ServiceLevelName & "\Display"

        Dim iTemp As Integer = 0
        Dim iScreenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim iScreenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim iDifference As Integer = 40
        Dim bCentreToParent As Boolean = False

        ReadRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_WIDTH, iTemp)

        If iTemp <> 0 Then
            Me.Width = iTemp
        Else
            'Make window bigger than usual by default
            Me.Width = 928
        End If

        ReadRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_HEIGHT, iTemp)

        If iTemp <> 0 Then
            Me.Height = iTemp
        Else
            'Make window bigger than usual by default
            Me.Height = 640
        End If

        ReadRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_LEFT, iTemp)

        ' Left is restored only if it lies at least iDifference pixels short of the primary
        ' screen's right edge. With a 1920-wide screen the limit is 1880, so a stored 1900 is
        ' rejected and 1800 is kept, which stops the window opening off the right edge.
        If iTemp <> 0 AndAlso iTemp < iScreenWidth - iDifference Then
            Me.Left = iTemp
        End If

        ReadRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_TOP, iTemp)

        If iTemp <> 0 AndAlso iTemp < iScreenHeight - iDifference Then
            Me.Top = iTemp
        End If

        ' FormWindowState.Normal is 0, the same as a missing value, so after a normal-state save
        ' the window is still centred on its parent, replacing the restored Left/Top. Only a
        ' stored Maximized is applied, and Minimized is never written.
        ReadRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_STATE, iTemp)

        If iTemp = 0 Then
            bCentreToParent = True
        Else
            If iTemp = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Maximized
            End If
        End If

        ' The caller's flag overrides centring so that a manually positioned form keeps its place.
        If bCentreToParent AndAlso Not bForceDontCentreToParent Then
            Me.CenterToParent()

        End If

    End Sub

    ''' <summary>
    ''' Writes only the state when the window is maximized, so the bounds from the last normal-state
    ''' close survive for the next restore. A minimized window writes nothing at all.
    ''' </summary>
    Private Sub SaveSettings()

        If Me.WindowState = FormWindowState.Maximized Then
            WriteRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_STATE, CInt(Me.WindowState))
        Else
            If Me.WindowState = FormWindowState.Normal Then
                WriteRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_STATE, CInt(Me.WindowState))
                WriteRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_LEFT, Me.Left)
                WriteRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_TOP, Me.Top)
                WriteRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_WIDTH, Me.Width)
                WriteRegistry(Registry.CurrentUser, REGLOC_DISPLAY_SETTINGS, REGNAME_PRINT_PREVIEW_WINDOW_HEIGHT, Me.Height)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Appends a suffix naming the report type to the specification title; for example, "Office"
    ''' with smRTMaintenance gives "Office (Maintenance Log)", and smRTDefault adds nothing.
    ''' </summary>
    Private Sub SetFormTitle(ByVal title As String)
        Dim strReportTypeTitle As String
        Dim strTitle As String


        'Get the appropriate report type
        strTitle = title

        Select Case m_objPrintOptions.ReportType
            Case SpecData2.smReportType.smRTDefault
                strReportTypeTitle = ""
            Case SpecData2.smReportType.smRTContractAdmin
                strReportTypeTitle = " (Contract Administrator's Action Report)"
            Case SpecData2.smReportType.smRTContractor
                strReportTypeTitle = " (Main Contractor's Actions Report)"
            Case SpecData2.smReportType.smRTMaintenance
                strReportTypeTitle = " (Maintenance Log)"
            Case SpecData2.smReportType.smRTManufacturer
                strReportTypeTitle = " (Manufacturer's Product Report)"
            Case SpecData2.smReportType.smRTHealthAndSafety
                strReportTypeTitle = " (Health and Safety Considerations)"
        End Select

        Me.Text = strTitle & strReportTypeTitle

    End Sub
#End Region


#Region "Events"
    ''' <summary>
    ''' Each of the four permission levels adds the same Export and Print buttons. Any other level
    ''' returns here before the Close button, the table of contents and the tool changes below are
    ''' applied.
    ''' </summary>
    Private Sub frmPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Select Case UserPermission
            Case UserPermissions.Standard
                AddExportFunctionality()
                AddCustomPrintFunctionality()
            Case UserPermissions.Advanced
                AddExportFunctionality()
                AddCustomPrintFunctionality()
            Case UserPermissions.Expert
                AddExportFunctionality()
                AddCustomPrintFunctionality()
            Case UserPermissions.Supervisor
                AddExportFunctionality()
                AddCustomPrintFunctionality()
            Case Else
                Exit Sub
        End Select


        'Finally add closed label
        Dim btnClose As New DataDynamics.ActiveReports.Toolbar.Button()

        btnClose.Enabled = True
        btnClose.Caption = "&Close"
        btnClose.ToolTip = "Close the print preview without printing"
        btnClose.ImageIndex = 2
        btnClose.ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.TextAndIcon
        ' Id 5002 is matched in arvDocumentViewer_ToolClick to close the form.
        btnClose.Id = 5002
        arvDocumentViewer.Toolbar.Tools.Add(btnClose)

        arvDocumentViewer.TableOfContents.Visible = True
        'Turn off PDF indicator here
        arvDocumentViewer.Toolbar.Tools(6).Visible = False

        'Turn off Word indicator here
        arvDocumentViewer.Toolbar.Tools(7).Visible = False

        ' The Export and Print buttons are created disabled and enabled only here, once the
        ' toolbar is complete. Both exist at this point because the permission check above returns
        ' early when they were not added.
        Dim btnExport As DataDynamics.ActiveReports.Toolbar.Tool = arvDocumentViewer.Toolbar.Tools.ToolById(5001)
        Dim btnPrint As DataDynamics.ActiveReports.Toolbar.Tool = arvDocumentViewer.Toolbar.Tools.ToolById(5003)

        btnExport.Enabled = True
        btnPrint.Enabled = True

    End Sub

    ''' <summary>
    ''' Appends a separator and a disabled Export button with Id 5001 to the end of the viewer
    ''' toolbar; frmPreview_Load enables it later.
    ''' </summary>
    Private Sub AddExportFunctionality()
        'Add new export button to toolbar 
        Dim btnExport As New DataDynamics.ActiveReports.Toolbar.Button()
        Dim btnExportSeparator As New DataDynamics.ActiveReports.Toolbar.Separator()

        arvDocumentViewer.Toolbar.Tools.Add(btnExportSeparator)

        btnExport.Enabled = False
        btnExport.Caption = "&Export..."
        btnExport.ToolTip = "Export document to different file formats"
        btnExport.ImageIndex = 2
        btnExport.ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.TextAndIcon
        btnExport.Id = 5001
        arvDocumentViewer.Toolbar.Tools.Add(btnExport)

    End Sub

    ''' <summary>
    ''' Replaces the tool at position 2 of the viewer toolbar with a disabled Print button with Id
    ''' 5003, so its clicks reach arvDocumentViewer_ToolClick instead of the viewer's own handling.
    ''' Removing and then inserting leaves the positions of later tools unchanged.
    ''' </summary>
    Private Sub AddCustomPrintFunctionality()
        Dim btnCustomPrint = New DataDynamics.ActiveReports.Toolbar.Button()

        arvDocumentViewer.Toolbar.Tools.RemoveAt(2)
        btnCustomPrint.Enabled = False
        btnCustomPrint.Caption = "&Print"
        btnCustomPrint.ToolTip = "Print document"
        btnCustomPrint.ImageIndex = 1
        btnCustomPrint.ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.TextAndIcon
        btnCustomPrint.Id = 5003
        arvDocumentViewer.Toolbar.Tools.Insert(2, btnCustomPrint)
    End Sub

    ''' <summary>
    ''' Routes toolbar clicks by the custom Ids: 5001 exports, 5002 closes and 5003 prints. Clicks
    ''' on the viewer's own tools fall through untouched.
    ''' </summary>
    Private Sub arvDocumentViewer_ToolClick(ByVal sender As Object, ByVal e As DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs) Handles arvDocumentViewer.ToolClick
        If e.Tool.Id = 5001 Then
            Dim frmEO As New frmExportOptions()
            Dim strPDFPassword As String = ""
            Dim enumExportType As ExportType
            Dim enumExportOptions As clsSpecExporter.ExportOptions


            With frmEO

                'Only show PDF font option if toggled
                If m_objSpecification.StyleSheet.GetStylesheetLight.Contains("Calibri") OrElse m_objSpecification.StyleSheet.HeaderFooterXML.Contains("Calibri") Then
                    ' Flags the dialog when the stylesheet or the header/footer XML mentions the
                    ' Calibri font, so it can show its PDF font option.
                    .PDFFontIssue = True
                End If

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The PDF, RTF and text choices only set enumExportType and fall through to
                    ' Export. The specification choice and the remaining three choices run their
                    ' own export and leave with Exit Sub. Any other choice leaves enumExportType
                    ' at its default.
                    Select Case .ExportChosenType
                        Case frmExportOptions.ExportType.ExportPDF
                            If .SetPdfPassword Then
                                enumExportType = modPublicMethods.ExportType.PDFPasswordProtected
                                strPDFPassword = .PdfPassword
                            Else
                                enumExportType = modPublicMethods.ExportType.PDF
                            End If
                        Case frmExportOptions.ExportType.ExportRTF
                            enumExportType = modPublicMethods.ExportType.RTF
                        Case frmExportOptions.ExportType.ExportTXT
                            enumExportType = modPublicMethods.ExportType.Text
                        Case frmExportOptions.ExportType.ExportSpec
                            'Export specification
                            If .chkSpecMakeSpecReadOnly.Checked Then
                                ' enumExportOptions starts at its zero default, so the combined
                                ' flags cover only the boxes that are ticked.
                                enumExportOptions = enumExportOptions Or clsSpecExporter.ExportOptions.MakeFileReadOnly
                            End If
                            If .chkSpecRemoveDocumentPermissions.Checked Then
                                enumExportOptions = enumExportOptions Or clsSpecExporter.ExportOptions.RemoveDocumentPermissions
                            End If
                            If .chkSpecRemoveUserGuidance.Checked Then
                                enumExportOptions = enumExportOptions Or clsSpecExporter.ExportOptions.RemoveUserGuidance
                            End If

                            'Export Spec

                            Dim arSelectedSections As New ArrayList(m_colSelectedSections)

                            ' Assigning the WithEvents field hooks this exporter's events to the
                            ' progress handlers at the end of the class before ExportSpecification
                            ' runs.
                            m_objSpecExporter = New clsSpecExporter(m_objWorkspace, m_objSpecification, arSelectedSections, enumExportOptions)

                            m_objSpecExporter.ExportSpecification()

                            Exit Sub

                        Case frmExportOptions.ExportType.ExportKeyNoteText
                            Dim arSelectedSections As New ArrayList(m_colSelectedSections)

                            clsPublisher.ExportToKeyNoteFormat(m_objSpecification, arSelectedSections, KeyNoteFormat.Text_2010)

                            Exit Sub

                        Case frmExportOptions.ExportType.ExportKeyNoteMDB
                            Dim arSelectedSections As New ArrayList(m_colSelectedSections)

                            clsPublisher.ExportToKeyNoteFormat(m_objSpecification, arSelectedSections, KeyNoteFormat.MDB_2010)

                            Exit Sub

                        Case frmExportOptions.ExportType.ExportKeyNoteSPC
                            Dim arSelectedSections As New ArrayList(m_colSelectedSections)

                            clsPublisher.ExportToKeyNoteFormat(m_objSpecification, arSelectedSections, KeyNoteFormat.SPC_2010)

                            Exit Sub

                    End Select
                    Export(enumExportType, strPDFPassword)
                End If
            End With
        End If

        If e.Tool.Id = 5002 Then


            Me.Close()
            Exit Sub
        End If

        If e.Tool.Id = 5003 Then

            ' The main document is printed first, and schedules follow only after it.
            m_objMainReport.Document.Print()


            'If there are schedules selected from the add-in, print them.
            If m_colSelectedSchedules IsNot Nothing AndAlso m_colSelectedSchedules.Count > 0 Then

                'Give the previous dialog time to close
                Application.DoEvents()

                ' Schedules are printed through Excel, so without it the user only gets a message.
                If IsExcelInstalled() Then
                    If MsgBox("About to continue to print schedules. Do you wish to continue?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, GetProductName()) = MsgBoxResult.Yes Then
                        PrintSelectedSchedules(m_colSelectedSchedules)
                    End If
                Else
                    MsgBox(GetExcelErrorMessage, MsgBoxStyle.Information, GetProductName())
                End If
                
            End If

            Exit Sub
        End If
    End Sub

#End Region


#Region " Export methods "

    ''' <summary>
    ''' Asks for a target file, writes the viewed document with the ActiveReports exporter that
    ''' matches enumExportType, optionally exports the selected schedules, then offers to open the
    ''' result. Any failure in these steps is reported in one message rather than raised to the
    ''' toolbar handler.
    ''' </summary>
    Private Sub Export(ByVal enumExportType As ExportType, Optional ByVal strPassword As String = "")
        Dim objExportType As Object = Nothing
        Dim objSaveFileDialog As SaveFileDialog
        Dim objProcess As Process
        Dim strFileName As String
        Dim strExtension As String = ""
        Dim arrString() As String
        Dim blnExportedSchedules As Boolean
        Dim objFileInfo As FileInfo
        Dim strMessage As String
        Try
            objProcess = New Process
            objSaveFileDialog = New SaveFileDialog

            ' Sets the dialog's title, filter and default extension; strExtension keeps the dotted
            ' form, such as ".pdf", for the closing message.
            Select Case enumExportType
                Case modPublicMethods.ExportType.Excel
                    objSaveFileDialog.Title = "Export To Excel File"
                    objSaveFileDialog.Filter = "Excel Workbook(*.xls)|*.xls"
                    objSaveFileDialog.DefaultExt = "xls"
                    strExtension = "." & objSaveFileDialog.DefaultExt

                Case modPublicMethods.ExportType.PDF, modPublicMethods.ExportType.PDFPasswordProtected
                    objSaveFileDialog.Title = "Export To PDF File"
                    objSaveFileDialog.Filter = "Portable Document Format(*.pdf)|*.pdf"
                    objSaveFileDialog.DefaultExt = "pdf"
                    strExtension = "." & objSaveFileDialog.DefaultExt

                Case modPublicMethods.ExportType.RTF
                    objSaveFileDialog.Title = "Export To RTF File"
                    objSaveFileDialog.Filter = "Rich Text Format(*.rtf)|*.rtf"
                    objSaveFileDialog.DefaultExt = "rtf"
                    strExtension = "." & objSaveFileDialog.DefaultExt

                Case modPublicMethods.ExportType.Text
                    objSaveFileDialog.Title = "Export To Text File"
                    objSaveFileDialog.Filter = "Plain Text(*.txt)|*.txt"
                    objSaveFileDialog.DefaultExt = "txt"
                    strExtension = "." & objSaveFileDialog.DefaultExt

            End Select

            ' AddExtension adds DefaultExt when the typed name has no extension.
            objSaveFileDialog.AddExtension = True

            'Get the directory and name of the last used file
            objFileInfo = New IO.FileInfo(m_objSpecification.FileName)


            objSaveFileDialog.FileName = GetParentFolder(objFileInfo.FullName)

            'Default to the last spec name used
            arrString = Split(objFileInfo.FullName, ".")
            ' Only the file's extension is removed. For example, "C:\Specs\Office.spec"
            ' gives "C:\Specs\Office", and AddExtension then appends the chosen format's
            ' extension.
            If Not arrString Is Nothing Then
                objSaveFileDialog.FileName = Path.ChangeExtension(objFileInfo.FullName, Nothing)
            Else
                objSaveFileDialog.FileName = ""
            End If

            ' Cancelling the dialog ends the export with nothing written.
            If objSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                strFileName = objSaveFileDialog.FileName
            Else
                Exit Sub
            End If

            If strFileName = "" Then Exit Sub
            
            Select Case enumExportType
                Case modPublicMethods.ExportType.PDF
                    objExportType = New DataDynamics.ActiveReports.Export.Pdf.PdfExport()
                    ' objExportType is typed Object, so these settings are bound late, at run
                    ' time, against whichever exporter was created.
                    objExportType.ExportBookmarks = True
                    objExportType.ConvertMetaToPng = True 'In case image is in ole format
                Case modPublicMethods.ExportType.PDFPasswordProtected
                    objExportType = New DataDynamics.ActiveReports.Export.Pdf.PdfExport()
                    objExportType.ExportBookmarks = True
                    objExportType.ConvertMetaToPng = True 'In case image is in ole format
                    ' 128-bit encryption is set only for a non-empty password, so an empty one
                    ' gives an unprotected PDF even for this type.
                    If strPassword <> "" Then
                        Dim objTempEx As DataDynamics.ActiveReports.Export.Pdf.PdfExport = CType(objExportType, DataDynamics.ActiveReports.Export.Pdf.PdfExport)
                        objTempEx.Security.UserPassword = strPassword
                        objTempEx.Security.Encrypt = True
                        objTempEx.Security.Use128Bit = True
                    End If
                Case modPublicMethods.ExportType.RTF
                    objExportType = New DataDynamics.ActiveReports.Export.Rtf.RtfExport()
                Case modPublicMethods.ExportType.Text
                    objExportType = New DataDynamics.ActiveReports.Export.Text.TextExport()
                    ' Encoding.Unicode writes the text file as UTF-16 little-endian.
                    CType(objExportType, DataDynamics.ActiveReports.Export.Text.TextExport).Encoding = Encoding.Unicode
                Case modPublicMethods.ExportType.Excel
                    objExportType = New DataDynamics.ActiveReports.Export.Xls.XlsExport()
                    objExportType.AutoRowHeight = True
                    objExportType.RemoveVerticalSpace = True
                    objExportType.UseCellMerging = True
            End Select

            ' If enumExportType matched no case above, objExportType is still Nothing and this
            ' call throws, which the outer Catch reports.
            objExportType.Export(m_objMainReport.Document, strFileName)

            'If there are schedules selected from the add-in, export them as well in the same format as the main document
            blnExportedSchedules = False
            ' Schedules go to separate .xls files whatever format the main document used.
            If m_colSelectedSchedules IsNot Nothing AndAlso m_colSelectedSchedules.Count > 0 Then
                If IsExcelInstalled() Then
                    'Give the previous dialog time to close
                    Application.DoEvents()
                    If MsgBox("About to continue to export schedules as individual Excel(.xls) files." & vbNewLine & vbNewLine & "Do you wish to continue?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, GetProductName()) = MsgBoxResult.Yes Then
                        ExportSelectedSchedules(m_colSelectedSchedules)
                        ' Set as soon as the user agrees, even if individual schedule dialogs are
                        ' later cancelled.
                        blnExportedSchedules = True
                    End If
                Else
                    MsgBox(GetExcelErrorMessage, MsgBoxStyle.Information, GetProductName)
                End If
            End If

            If blnExportedSchedules Then
                strMessage = "Export successful." & vbNewLine & vbNewLine & "The Excel files exported successfully to the file system." & vbNewLine & vbNewLine & "Do you want to open the saved " & strExtension & " file?"
            Else
                strMessage = "Export successful. Do you want to open the saved " & strExtension & " file?"
            End If

            If MessageBox.Show(strMessage, GetProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                Try
                    objProcess.EnableRaisingEvents = False
                    ' Starting with just a file name lets the shell open it in the program
                    ' registered for its extension.
                    objProcess.StartInfo.FileName = strFileName
                    objProcess.Start()

                Catch objEx As Exception
                    ' The inner Try keeps a failure to open the file separate from the export
                    ' failure message.
                    Call MessageBox.Show("Open file operation unsuccessful." & vbNewLine & objEx.Message, GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End Try
            End If

        Catch objE As Exception
            Call MessageBox.Show("It was not possible to export your specification." & vbNewLine & objE.Message, GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder part of a path, or an empty string when FileInfo rejects the path.
    ''' </summary>
    Private Function GetParentFolder(ByVal filename As String) As String
        Dim objInfo As IO.FileInfo

        Try

            objInfo = New IO.FileInfo(filename)
            Return objInfo.DirectoryName

        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region " Schedules methods "
    ''' <summary>
    ''' For each selected schedule, looks up its worksection by group and section key and asks, in
    ''' its own save dialog, where to write it as Excel. Checked-out worksections are skipped with a
    ''' message. Cancelling one dialog or giving an empty name skips only that schedule, while an
    ''' export exception stops the rest.
    ''' </summary>
    Private Sub ExportSelectedSchedules(ByVal colSchedulesToPrint As Collection)
        Dim strGroupKey As String
        Dim strWorksectionKey As String
        Dim objWorksection As SpecData2.Worksection
        Dim objItemDetails As clsItemDetails
        Dim strFilename As String
        Dim objFileDialog As SaveFileDialog

        If colSchedulesToPrint Is Nothing Then Exit Sub
        If colSchedulesToPrint.Count < 0 Then Exit Sub

        For Each objItemDetails In colSchedulesToPrint

            strGroupKey = objItemDetails.GroupKey
            strWorksectionKey = objItemDetails.SectionKey

            ' A missing key makes this lookup fail with no local handler, so when called from
            ' Export the outer Catch there reports it.
            objWorksection = m_objSpecification.Groups.Item(strGroupKey).Worksections.Item(strWorksectionKey)

            If Not objWorksection.IsCheckedOut Then
                objFileDialog = New SaveFileDialog
                With objFileDialog
                    .Title = "Export Schedule"
                    .InitialDirectory = modPublicValues.DefaultSpecLocation
                    ' With OverwritePrompt off, the dialog does not ask for confirmation when an
                    ' existing file is chosen.
                    .OverwritePrompt = False
                    .Filter = "Excel file (*.xls) | *.xls"
                    .DefaultExt = "xls"
                    .AddExtension = True
                    ' The default name is the worksection title, so "Doors" gives "Doors.xls" in
                    ' DefaultSpecLocation.
                    .FileName = objWorksection.Title & ".xls"

                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        strFilename = .FileName

                        If strFilename <> "" Then
                            Try
                                objWorksection.ExportAndShowExcelTable(strFilename)
                            Catch ex As Exception
                                MsgBox("There was a problem exporting the schedule." & vbNewLine & vbNewLine & "Please ensure you specified a valid file path and name and have write permissions to this location." & vbNewLine & vbNewLine & "Also, please ensure Microsoft Excel is installed on your machine to view schedules.", MsgBoxStyle.Information, GetProductName)
                                Exit Sub
                            End Try


                        End If
                    End If
                End With
            Else
                MsgBox("Schedule '" & objWorksection.Title & "' cannot be exported as it is already open for editing.", MsgBoxStyle.Information, GetProductName)
                Continue For
            End If
        Next

    End Sub


    ''' <summary>
    ''' Exports each selected schedule that is not checked out to a temporary .xls file, prints it
    ''' through the shell and deletes it. A failed export stops the remaining schedules.
    ''' </summary>
    Private Sub PrintSelectedSchedules(ByVal colSelectedSchedules As Collection)
        Dim strGroupKey As String
        Dim strWorksectionKey As String
        Dim objWorksection As SpecData2.Worksection
        Dim objItemDetails As clsItemDetails
        Dim strTempFileName As String


        If colSelectedSchedules Is Nothing Then Exit Sub
        If colSelectedSchedules.Count < 0 Then Exit Sub

        For Each objItemDetails In colSelectedSchedules
            strGroupKey = objItemDetails.GroupKey
            strWorksectionKey = objItemDetails.SectionKey

            objWorksection = m_objSpecification.Groups.Item(strGroupKey).Worksections.Item(strWorksectionKey)

            If Not objWorksection.IsCheckedOut Then
                'Export the xls to the temp directory
                strTempFileName = IO.Path.GetTempFileName
                'now give this temp file name the proper ext and delete the file
                'so that it does not upset the export alerady. This should never
                'happen and will cause the file to not exist, hence happens next
                If IO.File.Exists(strTempFileName) Then
                    ' GetTempFileName creates an empty .tmp file; deleting it leaves only the
                    ' unique name to reuse.
                    IO.File.Delete(strTempFileName)
                End If

                ' Swaps the extension, so tmp3F2A.tmp becomes tmp3F2A.xls, letting the shell's
                ' print verb find the Excel association.
                strTempFileName = strTempFileName.Replace(".tmp", ".xls")

                If objWorksection.ExportAndShowExcelTable(strTempFileName) Then
                    PrintTempExcelFile(strTempFileName)
                    ' Runs after PrintTempExcelFile returns, and that method waits for the print
                    ' process only when Start reports a new process.
                    IO.File.Delete(strTempFileName)
                Else
                    MsgBox("Please ensure Microsoft Excel is installed to view schedules.", MsgBoxStyle.Exclamation, GetProductName)
                    Return
                End If
            Else
                MsgBox("Schedule '" & objWorksection.Title & "' cannot be printed as it is already open for editing.", MsgBoxStyle.Information, GetProductName)
                Continue For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the shell's Print verb for the file's type, which needs UseShellExecute. Errors are
    ''' shown here and not rethrown, so the caller still goes on to delete the file.
    ''' </summary>
    Private Sub PrintTempExcelFile(ByVal strTempFileName As String)
        Try
            Dim objProcess As New Process()
            objProcess.StartInfo.Verb = "Print"
            objProcess.StartInfo.FileName = strTempFileName
            objProcess.StartInfo.UseShellExecute = True
            objProcess.StartInfo.CreateNoWindow = False
            'Start the process; False means the file went to a program that was already running
            If objProcess.Start() Then
                'Wait until end of process
                objProcess.WaitForExit()
            End If
        Catch ex As Exception
            MsgBox("There was a problem printing the schedule." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, GetProductName)
        End Try
    End Sub

#End Region

#Region " Overrides "
    ''' <summary>
    ''' Saves window placement on every close, including the Close button's Me.Close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        SaveSettings()

    End Sub
#End Region


    ''' <summary>
    ''' Builds and shows a progress form with a Cancel button, ranged 0 to 100 until
    ''' InitialiseProgressBar sets the real item count.
    ''' </summary>
    Private Sub m_objSpecExporter_ExportStarted() Handles m_objSpecExporter.ExportStarted

        Me.m_bCancelOperation = False

        m_frmProgress = New frmProgressBar()
        With m_frmProgress
            .Text = "Processing Document..."
            .ShowInTaskbar = False
            .CancelButtonVisible = True
            .InfoText = "Initialising..."
        End With

        With m_frmProgress.GetProgressBarUc
            .Minimum = 0
            .Maximum = 100
        End With

        ' DoEvents before and after Show lets pending messages, including the new form's painting,
        ' be handled before the exporter carries on.
        Call Application.DoEvents()

        Call m_frmProgress.Show()
        Call m_frmProgress.BringToFront()

        Call Application.DoEvents()

    End Sub

    Private Sub m_objSpecExporter_ExportFinished() Handles m_objSpecExporter.ExportFinished

        If m_frmProgress IsNot Nothing Then
            m_frmProgress.Close()
        End If

      
    End Sub

    ''' <summary>
    ''' Uses m_frmProgress without a null check, so ExportStarted must have fired first.
    ''' </summary>
    Private Sub m_objSpecExporter_InitialiseProgressBar(ByVal intNumItemsToProcess As Integer) Handles m_objSpecExporter.InitialiseProgressBar

        With m_frmProgress.GetProgressBarUc
            .Minimum = 0
            .Maximum = intNumItemsToProcess
        End With

        Call Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Shows the two keys joined with no separator, so group "F" and section "10" give "Processing
    ''' section: F10", and moves the bar to the processed count.
    ''' </summary>
    Private Sub m_objSpecExporter_ReportProgress(ByVal strGroupKey As String, ByVal strWorksectionKey As String, ByVal intItemsProcessed As Integer) Handles m_objSpecExporter.ReportProgress

        If m_frmProgress IsNot Nothing Then

            m_frmProgress.InfoText = "Processing section: " & strGroupKey & strWorksectionKey
            m_frmProgress.SetPBValue(intItemsProcessed)

            ' Cancel is polled here, so it takes effect only at the next progress report; the
            ' exporter is then told to stop and the form is closed.
            If m_frmProgress.CancelOperation Then

                m_bCancelOperation = True
                Call m_objSpecExporter.CancelExport()
                Call m_frmProgress.Close()

            End If

            ' Lets the progress form repaint and register a Cancel click before the next report
            ' arrives.
            Call Application.DoEvents()

        End If

    End Sub


End Class
