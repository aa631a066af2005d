' Turns a specification into printed, previewed or exported output. Print, PrintPreview and the
' report-based Export formats all go through RunReport. RunReport reads the section selection from
' the document view, builds a fresh arMainReport and runs it while a shared progress form counts
' its section events. It leaves a cancel flag that each caller checks before using the report.
' Spec and Keynote exports bypass the report: the former hands the work to clsSpecExporter and
' follows its events on the same progress form, and the latter writes text, SPC or Access rows
' itself. Selected schedules are handled afterwards as separate Excel files, one save or print per
' sheet.
Imports System.Runtime.InteropServices
Imports DataDynamics.ActiveReports.Export.Pdf
Imports DataDynamics.ActiveReports.Export.Rtf
Imports DataDynamics.ActiveReports.Export.Text
Imports DataDynamics.ActiveReports.Export.Xls
Imports BrabeRel.frmPreview
Imports System.Windows.Forms
Imports DataDynamics.ActiveReports
Imports System.IO
Imports System.Text
Imports SpecData2
Imports MelreRix
Imports System.Data.OleDb

'********************************************************************
' Purpose:	Provides functionality to publish a specification document
'********************************************************************

Public Class clsPublisher

#Region "Declarations"

    ''' <summary>
    ''' Holds the report built by the most recent RunReport. Callers set it to Nothing after each
    ''' use, so every print, preview or export starts from a new run. WithEvents lets its progress
    ''' events drive the progress form.
    ''' </summary>
    Private WithEvents m_arMainReport As Global.BrabeRel.arMainReport
    ''' <summary>
    ''' One progress form shared by the report run and by the specification exporter handlers; each
    ''' run replaces it with a new instance.
    ''' </summary>
    Private m_frmProgress As frmProgressBar
    ' added publishing document views
    Private m_objSpecification As Specification
    ''' <summary>
    ''' Workspace passed on to the preview form; Export takes its own workspace argument for the
    ''' specification exporter instead.
    ''' </summary>
    Private m_objWorkspace As Workspace
    ''' <summary>
    ''' Supplies the section selection through GetSectionsToPrint and raises ItemClicked, which this
    ''' class forwards to its own listeners.
    ''' </summary>
    Private WithEvents m_ucDocumentView As ucDocumentView
    Public Event ItemClicked()

    ' Variable to indicate if the user cancelled the operation
    Private m_bCancelOperation As Boolean

    ''' <summary>
    ''' Declared WithEvents so the started, progress and finished handlers below follow a
    ''' specification export; it must be assigned before ExportSpecification is called for those
    ''' handlers to fire.
    ''' </summary>
    Private WithEvents m_objSpecExporter As Global.BrabeRel.clsSpecExporter

    'For closing the Excel print option.
    Const WM_QUIT = &H12
    ''' <summary>
    ''' Win32 lookup of a top-level window by class name and title, returning its handle; used only
    ''' by CloseExcel.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" _
        Alias "FindWindowA" (ByVal lpClassName As String, _
        ByVal lpWindowName As String) As Long

    ''' <summary>
    ''' Win32 call that queues a message for a window's thread and returns without waiting for it to
    ''' be handled.
    ''' </summary>
    Private Declare Function PostMessage Lib "user32" _
        Alias "PostMessageA" (ByVal hwnd As Long, _
        ByVal wMsg As Long, ByVal wParam As Long, _
        ByVal lParam As Long) As Long

#End Region

#Region "Constructors / Destructors"

    ''' <summary>
    ''' Stores the workspace, specification and document view and fills the view from the
    ''' specification, so the section-selection queries work as soon as construction returns.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByVal objWorkspace As Workspace, ByVal objSpecification As Specification, ByVal objUcDocumentView As ucDocumentView)
        MyBase.New()

        InitializeCustom(objWorkspace, objSpecification, objUcDocumentView)

    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Displays a print preview to the caller
    ''' </summary>
    ''' <param name="objPrintOptions">Minimum details required for processing an ActiveReports document</param>
    ''' <param name="colSchedulesToPrint">Collection: Any schedules contained in this collection are excluded from processing as they will be printed separately</param>
    ''' <remarks></remarks>
    Public Sub PrintPreview(ByVal objPrintOptions As clsPrintOptions, Optional ByVal colSchedulesToPrint As Collection = Nothing)
        Dim objPrintPreview As frmPreview

        'Create the report & run
        RunReport(objPrintOptions, colSchedulesToPrint)

        ' RunReport clears the cancel flag and the progress handler may set it again; on cancel
        ' the partly run report is dropped and no preview opens.
        If m_bCancelOperation Then
            m_arMainReport = Nothing
            Exit Sub
        End If

        'Run the preview window
        objPrintPreview = New frmPreview(m_arMainReport, m_objWorkspace, m_objSpecification, objPrintOptions, GetSectionsToPrint(objPrintOptions.PrintSelectedSections), colSchedulesToPrint)

        ' ShowDialog blocks until the preview closes, so the report can be released straight
        ' afterwards.
        objPrintPreview.ShowDialog()
        objPrintPreview = Nothing

        'Requires a complete new run of the report
        m_arMainReport = Nothing

    End Sub

    ''' <summary>
    ''' Prints the document
    ''' </summary>
    ''' <param name="objPrintOptions">Minimum details required for processing an ActiveReports document</param>
    ''' <param name="colSchedulesToPrint">Collection: Any schedules contained in this collection are excluded from processing as they will be printed separately</param>
    ''' <remarks></remarks>
    Public Sub Print(ByVal objPrintOptions As clsPrintOptions, Optional ByVal colSchedulesToPrint As Collection = Nothing)

        'Create the report & run
        RunReport(objPrintOptions, colSchedulesToPrint)

        ' Same cancel check as the preview: a cancelled run prints nothing and also skips the
        ' schedule step.
        If m_bCancelOperation Then
            m_arMainReport = Nothing
            Exit Sub
        End If

        'Bring up the print dialog and print the document
        m_arMainReport.Document.Print()

        ' Prompt the user to ONLY print the selected schedules
        If Not colSchedulesToPrint Is Nothing Then

            ' Schedules were passed to the report separately, so they are printed here one by one
            ' through Excel, and only after the user confirms. Without Excel installed, the user
            ' only gets the error message.
            If colSchedulesToPrint.Count > 0 Then
                If modPublicValues.IsExcelInstalled Then
                    ' Processes pending window messages before the confirmation box is shown.
                    Application.DoEvents()

                    If MsgBox("About to continue to print schedules. Do you wish to continue?", vbYesNo Or MsgBoxStyle.Information, modPublicValues.GetProductName()) = vbYes Then
                        PrintSelectedSchedules(colSchedulesToPrint)
                    End If
                Else
                    MsgBox(modPublicValues.GetExcelErrorMessage, MsgBoxStyle.Information, modPublicValues.GetProductName())
                End If

            End If

        End If

        'Requires a complete new run of the report
        m_arMainReport = Nothing

    End Sub

    ''' <summary>
    ''' Exports the document to a defined format
    ''' </summary>
    ''' <param name="objPrintOptions">Minimum details required for processing an ActiveReports document</param>
    ''' <param name="colSchedulesToPrint">Collection: Any schedules contained in this collection are excluded from processing as they will be printed separately</param>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Sub Export(ByVal objWorkspace As Workspace, ByVal objPrintOptions As clsPrintOptions, ByVal colSectionsToPrint As Collection, Optional ByVal colSchedulesToPrint As Collection = Nothing)
        ' Keeps its default until the options form picks a report format; the Spec and Keynote
        ' choices return before it is read.
        Dim enumExportType As ExportType
        Dim objExport As Object
        Dim frmEO As frmExportOptions = New frmExportOptions
        Dim bExportContainedScehdules As Boolean

        'Populate the return values of the selected Export Options
        Dim strPassword As String = ""
        ' A Calibri reference in the stylesheet or in the header/footer XML sets PDFFontIssue on
        ' the options form before the dialog opens, so the form can act on it while the user picks
        ' a format.
        If m_objSpecification.StyleSheet.GetStylesheetLight.Contains("Calibri") OrElse m_objSpecification.StyleSheet.HeaderFooterXML.Contains("Calibri") Then
            frmEO.PDFFontIssue = True
        End If
        ' Bit flags combined with Or from the three check boxes below; starts with no flags set.
        Dim objSpecExportOptions As clsSpecExporter.ExportOptions

        ' Cancelling the options dialog ends Export with nothing run or written.
        If frmEO.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            'Process export of the document
            Select Case frmEO.ExportChosenType
                Case frmExportOptions.ExportType.ExportPDF
                    ' A PDF with a password becomes its own export type so encryption settings can
                    ' be applied once the file name is known; the password waits in strPassword
                    ' until then.
                    If frmEO.SetPdfPassword = True Then
                        enumExportType = ExportType.PDFPasswordProtected
                        strPassword = frmEO.PdfPassword
                    Else
                        enumExportType = ExportType.PDF
                    End If
                Case frmExportOptions.ExportType.ExportRTF
                    enumExportType = ExportType.RTF
                Case frmExportOptions.ExportType.ExportTXT
                    enumExportType = ExportType.Text
                Case frmExportOptions.ExportType.ExportSpec
                    If frmEO.chkSpecMakeSpecReadOnly.Checked = True Then
                        objSpecExportOptions = objSpecExportOptions Or clsSpecExporter.ExportOptions.MakeFileReadOnly
                    End If
                    If frmEO.chkSpecRemoveDocumentPermissions.Checked = True Then
                        objSpecExportOptions = objSpecExportOptions Or clsSpecExporter.ExportOptions.RemoveDocumentPermissions
                    End If
                    If frmEO.chkSpecRemoveUserGuidance.Checked = True Then
                        objSpecExportOptions = objSpecExportOptions Or clsSpecExporter.ExportOptions.RemoveUserGuidance
                    End If
                    ' The Spec export takes the selection from the document view and runs without
                    ' the ActiveReports report, so Export returns right after it.
                    Dim arSectionsToPrint = New ArrayList(GetSectionsToPrint(objPrintOptions.PrintSelectedSections))
                    m_objSpecExporter = New clsSpecExporter(objWorkspace, m_objSpecification, arSectionsToPrint, objSpecExportOptions)
                    m_objSpecExporter.ExportSpecification()
                    Exit Sub
                ' Each Keynote variant exports the same selected sections in a different file
                ' format, and each also returns without running the report.
                Case frmExportOptions.ExportType.ExportKeyNoteText
                    Dim arSectionsToPrint = New ArrayList(GetSectionsToPrint(objPrintOptions.PrintSelectedSections))
                    ExportToKeyNoteFormat(m_objSpecification, arSectionsToPrint, KeyNoteFormat.Text_2010)
                    Exit Sub
                Case frmExportOptions.ExportType.ExportKeyNoteMDB
                    Dim arSectionsToPrint = New ArrayList(GetSectionsToPrint(objPrintOptions.PrintSelectedSections))
                    ExportToKeyNoteFormat(m_objSpecification, arSectionsToPrint, KeyNoteFormat.MDB_2010)
                    Exit Sub
                Case frmExportOptions.ExportType.ExportKeyNoteSPC
                    Dim arSectionsToPrint = New ArrayList(GetSectionsToPrint(objPrintOptions.PrintSelectedSections))
                    ExportToKeyNoteFormat(m_objSpecification, arSectionsToPrint, KeyNoteFormat.SPC_2010)
                    Exit Sub
            End Select

            'Run the report and add the sections to export to the arreport object
            RunReport(objPrintOptions, colSchedulesToPrint)

            ' Only the report formats reach this point; a cancelled run leaves no file and shows
            ' no save dialog.
            If m_bCancelOperation Then
                m_arMainReport = Nothing
                Exit Sub
            End If

            objExport = Nothing
            ' The save dialog and process object are created only after the run succeeded;
            ' objExport stays Nothing until a file name has been chosen.
            Dim objOpenExportedFile As New Diagnostics.Process
            Dim sfdExportFile As New SaveFileDialog
            Dim strFullPath As String
            Dim strMsgForExportStatusMessageBox As String = ""
            Dim strExtensionForMessageBox As String = ""

            'Setup stream version of report
            Select Case enumExportType
                ' Each format sets title, filter and default extension. strExtensionForMessageBox
                ' keeps that extension with a leading dot, for example ".pdf", for the final
                ' question.
                Case ExportType.Excel
                    With sfdExportFile
                        .Title = "Export To Excel File"
                        .Filter = "Excel Workbook(*.xls)|*.xls"
                        .DefaultExt = "xls"
                        strExtensionForMessageBox = "." & .DefaultExt
                    End With

                Case ExportType.PDF, ExportType.PDFPasswordProtected
                    With sfdExportFile
                        .Title = "Export To PDF File"
                        .Filter = "Portable Document Format(*.pdf)|*.pdf"
                        .DefaultExt = "pdf"
                        strExtensionForMessageBox = "." & .DefaultExt
                    End With

                Case ExportType.RTF
                    With sfdExportFile
                        .Title = "Export To RTF File"
                        .Filter = "Rich Text Format(*.rtf)|*.rtf"
                        .DefaultExt = "rtf"
                        strExtensionForMessageBox = "." & .DefaultExt
                    End With

                Case ExportType.Text
                    With sfdExportFile
                        .Title = "Export To Text File"
                        .Filter = "Plain Text(*.txt)|*.txt"
                        .DefaultExt = "txt"
                        strExtensionForMessageBox = "." & .DefaultExt
                    End With
            End Select

            ' AddExtension appends the default extension when the typed name has none.
            With sfdExportFile
                .AddExtension = True
                ' Pre-fills the dialog with the specification file's folder and name minus its
                ' extension, so a specification saved as name.ext suggests name, and the dialog
                ' then adds ".pdf" or similar. Any exception from the path calls is swallowed, and
                ' the dialog simply opens without a suggested name.
                Try
                    Dim strFolder As String = System.IO.Path.GetDirectoryName(m_objSpecification.FileName)
                    Dim strfilename As String = System.IO.Path.GetFileNameWithoutExtension(m_objSpecification.FileName)
                    Dim strFullFileName As String = System.IO.Path.Combine(strFolder, strfilename)
                    .FileName = strFullFileName
                Catch ex As Exception

                End Try
            End With

            'Process user's request to save the file
            If sfdExportFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Create the complete file name string
                strFullPath = sfdExportFile.FileName
                If strFullPath = "" Then Exit Sub

                'Setup required object based on the output specified
                Select Case enumExportType
                    ' objExport is typed Object, so these property sets are bound at run time and
                    ' would fail only when executed if a member did not exist on the export class.
                    Case ExportType.PDF
                        objExport = New PdfExport
                        objExport.ExportBookmarks = True
                        objExport.ConvertMetaToPng = True
                    Case ExportType.PDFPasswordProtected
                        objExport = New PdfExport
                        objExport.ExportBookmarks = True
                        objExport.ConvertMetaToPng = True
                        ' An empty password gives the same unencrypted PDF as the plain option.
                        ' Otherwise the typed PdfExport reference sets a user password with
                        ' 128-bit encryption.
                        If strPassword <> "" Then
                            Dim objPdf As PdfExport
                            objPdf = objExport
                            objPdf.Security.UserPassword = strPassword
                            objPdf.Security.Encrypt = True
                            objPdf.Security.Use128Bit = True
                        End If
                    Case ExportType.RTF
                        objExport = New RtfExport
                    Case ExportType.Text
                        objExport = New TextExport
                        ' Writes UTF-16 text, so characters outside a single-byte code page are
                        ' kept in the exported file.
                        CType(objExport, TextExport).Encoding = System.Text.Encoding.Unicode
                    Case ExportType.Excel
                        objExport = New XlsExport
                        objExport.AutoRowHeight = True
                        objExport.RemoveVerticalSpace = True
                        objExport.UseCellMerging = True
                End Select

                'Processes the document's creation
                objExport.Export(m_arMainReport.Document, strFullPath)

                'Prompt the user to ONLY print the selected schedules
                bExportContainedScehdules = False

                ' Schedules passed to the report separately are offered afterwards as individual
                ' .xls files, with one save dialog each. This happens only after confirmation and
                ' only when Excel is installed.
                If Not colSchedulesToPrint Is Nothing Then

                    If colSchedulesToPrint.Count > 0 Then
                        If modPublicValues.IsExcelInstalled Then
                            Application.DoEvents()

                            If MsgBox("About to continue to export schedules as individual Excel(.xls) files." & vbNewLine & vbNewLine & "Do you wish to continue?", vbYesNo Or MsgBoxStyle.Information, modPublicValues.GetProductName()) = vbYes Then
                                ExportSelectedSchedules(colSchedulesToPrint)
                                bExportContainedScehdules = True
                            End If
                        Else
                            MsgBox(modPublicValues.GetExcelErrorMessage, MsgBoxStyle.Information, modPublicValues.GetProductName())
                        End If

                    End If

                End If

                'Inform user of Export success
                If bExportContainedScehdules = True Then
                    ' The wording differs only when schedules were exported; either way the
                    ' question is about opening the main exported file, not the schedules.
                    strMsgForExportStatusMessageBox = "Export successful." & vbNewLine & vbNewLine & _
                     "The Excel files exported successfully to the file system." & vbNewLine & vbNewLine & _
                     "Do you want to open the saved " & strExtensionForMessageBox & " file?"
                Else
                    strMsgForExportStatusMessageBox = "Export successful. Do you want to open the saved " & strExtensionForMessageBox & " file?"
                End If

                If MessageBox.Show(strMsgForExportStatusMessageBox, GetProductName(), _
                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                   MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                    'Open Exported file
                    Try
                        ' The process starts with just a file name, so the system opens the file
                        ' with the program associated with its extension. A failure is shown as a
                        ' warning and leaves the exported file in place.
                        objOpenExportedFile.EnableRaisingEvents = False
                        objOpenExportedFile.StartInfo.FileName = strFullPath
                        objOpenExportedFile.Start()
                    Catch ex As Exception
                        MessageBox.Show("Open file operation unsuccessful." & vbNewLine & ex.Message, _
                           GetProductName(), _
                           MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                           MessageBoxDefaultButton.Button1)
                    End Try
                End If

                'Kill print
                m_arMainReport = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the selected groups, worksections and clauses of a specification as a Keynote text
    ''' file, SPC file or Access database. It asks for a target file, then walks Groups, their
    ''' Worksections and the clauses parsed from each section's print XML, keeping only what
    ''' ContainsItem finds in alSectionsToPrint. Text and SPC lines collect in a StringBuilder that
    ''' is written in one go at the end, while MDB rows go straight into a copy of the template
    ''' database.
    ''' </summary>
    Friend Shared Overloads Sub ExportToKeyNoteFormat(ByVal objSpec As Specification,
        ByVal alSectionsToPrint As ArrayList,
        ByVal enumFormat As KeyNoteFormat)

        Dim frmProgress As frmProgressBar = Nothing
        Dim objDatabase As OleDbConnection = Nothing

        Try
            Dim blnErrors As Boolean = False

            Dim f As New System.IO.FileInfo(objSpec.FileName)
            ' Lowercases the file name and removes the extension text; for example "Plan.SPEC"
            ' gives "plan". This is the default save name and the base for the SPC title line and
            ' the database display name.
            Dim strFileName As String = f.Name.ToLower.Replace(f.Extension.ToLower, "")

            Dim objBuilderVal As New StringBuilder
            ' OleDb binds ? placeholders by position, so the parameters added later must follow
            ' this column order; their names play no part in binding.
            Dim strInsertGrpVM As String = "INSERT INTO Groups (ID, Parent, [Group], Description, MODIFIED) VALUES (?, ?, ?, ?, ?)"
            Dim strInsertNC As String = "INSERT INTO Keynotes (ID, [Key], [Note], [Parent Group]) VALUES (?, ?, ?, ?)"
            Dim objCommand As OleDbCommand

            Dim objGroup As Group
            Dim objSection As Worksection

            Dim SaveDialog As SaveFileDialog
            Dim strFileSelected, strMessage, strCon As String
            Dim intGroupCount As Integer

            Dim strGroup, strSection As String

            Dim strDescription, strGroupTitle, strSectionText As String
            Dim intCtr, intGroupCtr, intSectionCtr As Integer
            Dim intSectionCtrVM As Integer

            Dim strClauseNumber As String
            Dim strClauseTitle As String
            Dim blnIsClauseHeading As Boolean
            Dim blnClauseHideNumber As Boolean

            frmProgress = New frmProgressBar

            intGroupCount = 0

            If objSpec Is Nothing Then
                Throw New Exception("Specification object not set")
            End If

            Dim strFilterToShowUser As String = ""
            Dim strDefaultExtension As String = ""

            ' Get filter details based on required format
            Select Case enumFormat
                ' Each format maps to a file filter and a default extension; a format not listed
                ' here leaves both empty.
                Case KeyNoteFormat.Text_2010
                    strFilterToShowUser = "Keynote text file (*.txt) | *.txt"
                    strDefaultExtension = "txt"
                Case KeyNoteFormat.SPC_2010
                    strFilterToShowUser = "Keynote text file (*.spc) | *.spc"
                    strDefaultExtension = "spc"
                Case KeyNoteFormat.MDB_2010
                    strFilterToShowUser = "Keynote database (*.mdb) | *.mdb"
                    strDefaultExtension = "mdb"
            End Select
            ' Save dialogue
            SaveDialog = New SaveFileDialog
            With SaveDialog
                .Title = "Export Keynote file"
                .InitialDirectory = modPublicValues.DefaultSpecLocation
                .FileName = strFileName
                .Filter = strFilterToShowUser
                .DefaultExt = strDefaultExtension

            End With

            ' Cancelling the save dialog returns before any file is written or any database is
            ' opened.
            If SaveDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                strFileSelected = SaveDialog.FileName

            Else
                Return ' User cancelled so simply exit
            End If

            ' The MDB target is a copy of KeynotesTemplate.mdb from the library folder,
            ' overwriting any existing file, so the Groups, Keynotes and Fingerprint tables
            ' already exist. A failed copy ends the export after a warning.
            If enumFormat = KeyNoteFormat.MDB_2010 Then
                Dim strSourceName As String
                strSourceName = modPublicValues.LibraryLocation & "KeynotesTemplate.mdb"
                Try
                    File.Copy(strSourceName, strFileSelected, True)

                Catch ex As Exception
                    MessageBox.Show("Error copying keynote template database." & vbCrLf & ex.Message, _
                        modPublicValues.GetProductName(), _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Exit Sub
                End Try

                ' Jet 4.0 connection to the copied file. It stays open for all inserts and is
                ' closed after the walk or in the outer catch.
                strCon = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFileSelected & ";"

                objDatabase = New OleDbConnection(strCon)
                objDatabase.Open()
                ' Put fingerprint on database
                Dim strDBName As String
                strDBName = strFileName & " keynotes"
                Dim strDescribeDB As String
                strDescribeDB = strDBName & " created using " & modPublicValues.GetProductName() & " " & Now.ToShortDateString
                Dim strFingerPrint As String
                ' Labels the template's fingerprint row with ID 1 using a display name such as
                ' "plan keynotes" and a description naming the product and today's date.
                strFingerPrint = "UPDATE Fingerprint SET DisplayName=?, Description=? WHERE ID=1"
                objCommand = New OleDbCommand(strFingerPrint, objDatabase)
                With objCommand
                    .Parameters.Add(New OleDbParameter("DisplayName", strDBName))
                    .Parameters.Add(New OleDbParameter("Description", strDescribeDB))
                    .ExecuteNonQuery()
                End With

            End If

            ' These counters drive the row IDs, and the numbering can skip values. Group IDs run
            ' 1, 2, 3 over selected groups only. Worksection IDs start at 1001 and advance for
            ' every worksection of a selected group, selected or not. Clause IDs count every
            ' parsed clause, whether written or not.
            intGroupCtr = 0
            intSectionCtrVM = 1000
            intCtr = 0
            strGroup = ""
            strGroupTitle = ""

            ' Get count of records
            intGroupCount = objSpec.Groups.Count
            ' Set up the progress bar
            frmProgress.GetProgressBarUc.Minimum = 0
            ' The maximum is the total group count, but the bar advances only for selected groups,
            ' so it may stop short of full.
            frmProgress.GetProgressBarUc.Maximum = intGroupCount
            frmProgress.Text = "Exporting clause details"
            frmProgress.Show()
            frmProgress.BringToFront()
            ' Lets the progress form paint before the long loop starts.
            Application.DoEvents()

            Dim strSPCText As String = ""
            ' An SPC file opens with a title line holding the base file name, cut to 100
            ' characters.
            If enumFormat = KeyNoteFormat.SPC_2010 Then
                strSPCText = TrimIfRequired(strFileName, 100)
                objBuilderVal.AppendLine(strSPCText)
            End If

            For Each objGroup In objSpec.Groups

                strGroup = objGroup.Key.Trim
                strGroupTitle = objGroup.Title.Trim

                ' Group-level check: the group passes when any selected item has this group key.
                If ContainsItem(alSectionsToPrint, strGroup) Then
                    intGroupCtr = intGroupCtr + 1

                    frmProgress.InfoText = strGroup & " " & strGroupTitle
                    frmProgress.SetPBValue(intGroupCtr)

                    Select Case enumFormat
                        ' Text format writes group rows as key, tab, title. SPC has no group rows.
                        ' MDB inserts a top-level Groups row with Parent 0 and the group counter
                        ' as its ID.
                        Case KeyNoteFormat.Text_2010
                            objBuilderVal.AppendLine(strGroup & vbTab & strGroupTitle)
                        Case KeyNoteFormat.SPC_2010
                            'Skip
                        Case KeyNoteFormat.MDB_2010
                            ' Write out group heading to VM sheet
                            objCommand = New OleDbCommand(strInsertGrpVM, objDatabase)
                            With objCommand
                                .Parameters.Add(New OleDbParameter("ID", intGroupCtr))
                                .Parameters.Add(New OleDbParameter("Parent", 0))
                                .Parameters.Add(New OleDbParameter("Group", strGroup))
                                .Parameters.Add(New OleDbParameter("Description", strGroupTitle))
                                .Parameters.Add(New OleDbParameter("MODIFIED", False))
                                .ExecuteNonQuery()
                            End With

                    End Select

                    strSection = ""
                    strSectionText = ""
                    intSectionCtr = 0

                    For Each objSection In objGroup.Worksections
                        ' Advanced before the selection test, so worksections that are skipped
                        ' still use up an ID.
                        intSectionCtrVM = intSectionCtrVM + 1
                        strSection = objSection.Key.Trim
                        strSectionText = objSection.Title.Trim

                        ' ensures deselected sheets, groups or clauses don't get written to the export
                        If ContainsItem(alSectionsToPrint, strGroup, strSection) Then

                            ' writes out section to both NC and VM sheet
                            Select Case enumFormat
                                ' Text rows hold section key, title and parent group key,
                                ' separated by tabs. SPC writes a "DIV key title" line set off by
                                ' blank lines. MDB inserts a Groups row whose Parent is the
                                ' current group ID.
                                Case KeyNoteFormat.Text_2010
                                    objBuilderVal.AppendLine(strSection & vbTab & strSectionText & vbTab & strGroup)
                                Case KeyNoteFormat.SPC_2010
                                    strSPCText = TrimIfRequired("DIV " & strSection & " " & strSectionText, 100)
                                    objBuilderVal.AppendLine(vbNewLine & strSPCText & vbNewLine)
                                Case KeyNoteFormat.MDB_2010
                                    ' Write out section heading to VM sheet
                                    objCommand = New OleDbCommand(strInsertGrpVM, objDatabase)
                                    With objCommand
                                        .Parameters.Add(New OleDbParameter("ID", intSectionCtrVM))
                                        .Parameters.Add(New OleDbParameter("Parent", intGroupCtr))
                                        .Parameters.Add(New OleDbParameter("Group", strSection))
                                        .Parameters.Add(New OleDbParameter("Description", strSectionText))
                                        .Parameters.Add(New OleDbParameter("MODIFIED", False))
                                        .ExecuteNonQuery()
                                    End With

                            End Select
                            ' Clauses come from the worksection's print XML, which
                            ' GetClausesCollection turns into clsItemDetails entries.
                            Dim objXML As New System.Xml.XmlDocument
                            objXML.LoadXml(objSection.GetPrintXML(True, True, False))
                            Dim oColl As Collection = modPublicMethods.GetClausesCollection(objXML, Nothing, True)

                            Dim oClauseDetails As clsItemDetails
                            For Each oClauseDetails In oColl
                                ' Counted for every clause, so a Keynote ID reflects the clause's
                                ' position across the whole export, not only among the written
                                ' rows.
                                intCtr = intCtr + 1

                                strClauseNumber = oClauseDetails.ClauseNumber.Trim
                                strClauseTitle = oClauseDetails.ClauseTitle.Trim
                                blnIsClauseHeading = oClauseDetails.IsClauseHeading
                                blnClauseHideNumber = oClauseDetails.ClauseHideNumber
                                strDescription = ""

                                ' Only clauses that are not headings and whose ClauseHideNumber
                                ' flag is set are exported; every other clause is skipped but
                                ' still counted above.
                                If blnIsClauseHeading = False And blnClauseHideNumber = True Then

                                    ' The key joins section key and clause number; for example,
                                    ' section "F10" and clause "110" give "F10/110".
                                    strDescription = strSection & "/" & strClauseNumber

                                    ' A failure on one clause is only flagged in blnErrors, and
                                    ' the loop moves on to the next clause. The final message then
                                    ' reports an incomplete export and names duplicate clause
                                    ' numbers as the reason.
                                    Try

                                        ' Write out clause to both NC and VM sheets
                                        Select Case enumFormat
                                            Case KeyNoteFormat.Text_2010
                                                objBuilderVal.AppendLine(strDescription & vbTab & strClauseTitle & vbTab & strSection)
                                            Case KeyNoteFormat.SPC_2010
                                                ' SPC clause lines take the form "key*title", for
                                                ' example "F10/110*Title", cut to 100 characters.
                                                strSPCText = TrimIfRequired(strDescription & "*" & strClauseTitle, 100)
                                                objBuilderVal.AppendLine(strSPCText)
                                            Case KeyNoteFormat.MDB_2010
                                                ' Write into NC sheet
                                                objCommand = New OleDbCommand(strInsertNC, objDatabase)
                                                ' Parent Group links the keynote to the worksection
                                                ' row inserted above through intSectionCtrVM.
                                                objCommand.Parameters.Add(New OleDbParameter("ID", intCtr))
                                                objCommand.Parameters.Add(New OleDbParameter("Key", strDescription))
                                                objCommand.Parameters.Add(New OleDbParameter("Note", strClauseTitle))
                                                objCommand.Parameters.Add(New OleDbParameter("Parent Group", intSectionCtrVM))
                                                objCommand.ExecuteNonQuery()
                                        End Select

                                    Catch ex As Exception
                                        blnErrors = True
                                    End Try
                                End If

                            Next
                        End If

                    Next

                End If

            Next

            'Clean up the progress bar
            If Not frmProgress Is Nothing Then
                ' The form is closed before the file is written or the database closed, so it is
                ' gone even if those later steps fail.
                frmProgress.Close()
                frmProgress = Nothing
            End If

            ' Write the text file or close the database
            If enumFormat = KeyNoteFormat.Text_2010 Or enumFormat = KeyNoteFormat.SPC_2010 Then
                Dim sw As New StreamWriter(strFileSelected)
                ' The whole text, keys and titles included, is written in upper case using
                ' StreamWriter's default UTF-8 encoding, replacing any existing file.
                sw.Write(objBuilderVal.ToString.ToUpper)
                sw.Flush()
                sw.Close()
                sw = Nothing
            Else
                'Tidy up after all the table writing has completed
                If Not objDatabase Is Nothing Then
                    objDatabase.Close()
                    objDatabase = Nothing
                End If
            End If

            ' blnErrors is set only by the per-clause catch, so it alone chooses between the plain
            ' success message and the incomplete-export warning.
            If blnErrors = False Then
                strMessage = "Export successful. Would you like to view this file?"
            Else
                strMessage = "Export complete. However, not all clauses were exported successfully." & vbCrLf & vbCrLf & _
                    "Duplicate clause numbers were found in this specification." & vbCrLf & vbCrLf & _
                    "Would you like to view this file?"
            End If

            If MessageBox.Show(strMessage, GetProductName(), _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                'Open the exported file
                Try
                    Dim objOpenExportedFile As New Diagnostics.Process
                    objOpenExportedFile.EnableRaisingEvents = False
                    objOpenExportedFile.StartInfo.FileName = strFileSelected
                    objOpenExportedFile.Start()

                Catch ex As Exception
                    MessageBox.Show("Open file operation unsuccessful." & vbNewLine & ex.Message, _
                        GetProductName(), _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                        MessageBoxDefaultButton.Button1)
                End Try
            End If

        Catch ex As Exception
            ' Any error not caught per clause, such as a failed database open or file write, is
            ' reported here. The connection and progress form are then closed if still set.
            MessageBox.Show("Error exporting clause details." & vbCrLf & ex.Message, _
                GetProductName(), _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)

            If Not objDatabase Is Nothing Then
                objDatabase.Close()
                objDatabase = Nothing
            End If

            'Clean up the progress bar
            If Not frmProgress Is Nothing Then
                frmProgress.Close()
                frmProgress = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Caps value at limit characters. A longer value keeps its first limit-3 characters, trimmed
    ''' of surrounding spaces, plus "...". With a limit of 100, a 130-character string becomes 97
    ''' characters plus "...", 100 in all. Shorter values come back unchanged.
    ''' </summary>
    Private Shared Function TrimIfRequired(ByVal value As String, ByVal limit As Integer) As String
        If value.Length > limit Then
            value = value.Substring(0, limit - 3).Trim & "..."
        End If
        Return value
    End Function

    ''' <summary>
    ''' Returns True on the first item whose GroupKey equals strGroupToCheck. When a section code is
    ''' given, that item's GroupKey and SectionKey joined must also equal it; for example, "F" and
    ''' "10" match "F10". Every list entry must be a clsItemDetails for the loop cast to succeed,
    ''' and an empty list gives False.
    ''' </summary>
    Private Shared Function ContainsItem(ByVal arrSection As ArrayList, ByVal strGroupToCheck As String, Optional ByVal strSectionCodeToCheck As String = "") As Boolean

        For Each objItem As clsItemDetails In arrSection

            If objItem.GroupKey = strGroupToCheck Then
                If strSectionCodeToCheck = "" OrElse objItem.GroupKey & objItem.SectionKey = strSectionCodeToCheck Then
                    Return True
                End If
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns the directory part of filename, or an empty string when FileInfo rejects the path.
    ''' </summary>
    Private Function GetParentFolder(ByVal filename As String) As String

        Try
            Return New System.IO.FileInfo(filename).DirectoryName
        Catch ex As Exception
            Return ""
        End Try

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Saves each schedule in the collection to its own .xls file chosen by the user. A cancelled
    ''' dialog or empty name skips just that sheet. An export error shows one message and stops the
    ''' remaining schedules.
    ''' </summary>
    Private Sub ExportSelectedSchedules(ByVal colSchedulesToPrint As Collection)
        'Process all required keys
        If colSchedulesToPrint Is Nothing Then Exit Sub
        If colSchedulesToPrint.Count < 0 Then Exit Sub

        Dim objItemDetails As clsItemDetails
        Dim objSheet As Worksection
        Dim strGroupKey As String
        Dim strSectionKey As String

        For Each objItemDetails In colSchedulesToPrint
            strGroupKey = objItemDetails.GroupKey
            strSectionKey = objItemDetails.SectionKey

            'Get the appropriate worksection object
            objSheet = m_objSpecification.Groups(strGroupKey).Worksections(strSectionKey)

            ' A checked-out sheet is skipped with a message, and the loop goes on to the next
            ' schedule.
            If Not objSheet.IsCheckedOut Then
                'Setup and run the save dialog to save the document to disk
                Dim sfdSaveTable As New SaveFileDialog

                With sfdSaveTable
                    .Title = "Export Schedule"
                    .InitialDirectory = modPublicValues.DefaultSpecLocation
                    ' With the overwrite prompt off, choosing an existing file gives no
                    ' confirmation before the export writes to it.
                    .OverwritePrompt = False
                    .Filter = "Excel file (*.xls)" & " | *.xls"
                    .DefaultExt = "xls"
                    .AddExtension = True
                    ' Suggests the sheet title as the file name; for example, a title of "Door
                    ' schedule" gives "Door schedule.xls".
                    .FileName = objSheet.Title & ".xls"

                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        'Process the save and view
                        If .FileName <> "" Then
                            Try
                                objSheet.ExportAndShowExcelTable(.FileName)
                            Catch objEx As Exception
                                MsgBox("There was a problem exporting the schedule." & vbNewLine & vbNewLine & "Please ensure you specified a valid file path and name and have write permissions to this location." & vbNewLine & vbNewLine & "Also, please ensure Microsoft Excel is installed on your machine to view schedules.", MsgBoxStyle.Information, modPublicValues.GetProductName())
                                Exit Sub
                            End Try
                        End If

                    End If
                End With
            Else
                'Prompt user that sheet cannot be exported as it is currently still checked-out
                MsgBox("Schedule '" & objSheet.Title & "' cannot be exported as it is already open for editing.", MsgBoxStyle.Information, modPublicValues.GetProductName())
            End If
        Next

    End Sub

    ''' <summary>
    ''' Processing all the tasks required to publish the document
    ''' </summary>
    ''' <param name="objPrintOptions">Minimum details required for processing an ActiveReports document</param>
    ''' <param name="colSchedulesToPrint">Collection: Any schedules contained in this collection are excluded from processing as they will be printed separately</param>
    ''' <remarks></remarks>
    Private Sub RunReport(ByVal objPrintOptions As clsPrintOptions, Optional ByVal colSchedulesToPrint As Collection = Nothing)
        ' Clears the cancel flag and shows a cancellable progress form sized to the number of
        ' sections. It then reads the selection from the document view and runs a new arMainReport
        ' over it, passing the schedule collection through to the report. Cancellation arrives
        ' through the ProgressBarUpdate handler while Run executes, so callers check
        ' m_bCancelOperation afterwards.
        Dim colSectionsToPrint As Collection

        'Create & configure a progress bar to update users of options
        m_bCancelOperation = False

        m_frmProgress = New frmProgressBar
        m_frmProgress.Text = "Processing Document..."
        m_frmProgress.ShowInTaskbar = False
        m_frmProgress.CancelButtonVisible = True
        m_frmProgress.InfoText = "Initialising..."
        With m_frmProgress.GetProgressBarUc
            .Minimum = 0
            ' The update handler adds one per event, so the bar fills as the report reports each
            ' section.
            .Maximum = GetSectionsToPrintCount(objPrintOptions.PrintSelectedSections)
        End With

        ' The DoEvents calls before and after Show let the new form paint before Run occupies the
        ' UI thread.
        System.Windows.Forms.Application.DoEvents()
        m_frmProgress.Show()
        m_frmProgress.BringToFront()
        System.Windows.Forms.Application.DoEvents()

        'Obtain user specified selections from document view
        colSectionsToPrint = GetSectionsToPrint(objPrintOptions.PrintSelectedSections)

        'Create the report & run
        m_arMainReport = New arMainReport(m_objSpecification, colSectionsToPrint, colSchedulesToPrint, objPrintOptions)

        ' Set Licence first
        If Not m_arMainReport Is Nothing Then
            ' The licence key from GetArWebKey is applied before Run.
            m_arMainReport.SetLicense(GetArWebKey)
        End If

        ' Run raises the progress events handled below; once it returns, the report document is
        ' ready for print, preview or export unless the run was cancelled.
        m_arMainReport.Run()

    End Sub

    ''' <summary>
    ''' Advances the bar by one for each update and shows the group and section keys joined. When
    ''' the user has pressed cancel, it sets the flag the callers check, cancels the report and
    ''' closes the form.
    ''' </summary>
    Private Sub m_arMainReport_ProgressBarUpdate(ByVal strGroupKey As String, ByVal strSectionKey As String) Handles m_arMainReport.ProgressBarUpdate
        'Update progress bar values
        If Not m_frmProgress Is Nothing Then
            m_frmProgress.InfoText = "Processing section: " & strGroupKey & strSectionKey
            m_frmProgress.SetPBValue(m_frmProgress.GetProgressBarUc.Value + 1)

            'Check for cancellation of the process
            If m_frmProgress.CancelOperation Then
                m_bCancelOperation = True
                m_arMainReport.Cancel()
                m_frmProgress.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the progress form when the report signals that it is done.
    ''' </summary>
    Private Sub m_arMainReport_ProgressBarClose() Handles m_arMainReport.ProgressBarClose
        If Not m_frmProgress Is Nothing Then m_frmProgress.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Populating the view here is what lets GetSectionsToPrint and GetSectionsToPrintCount return
    ''' the specification's sections later.
    ''' </summary>
    Private Sub InitializeCustom(ByVal objWorkspace As Workspace, ByRef objSpecification As Specification, ByVal objUcDocumentView As ucDocumentView)
        'Setup the document view control for this document
        m_objWorkspace = objWorkspace
        m_objSpecification = objSpecification
        m_ucDocumentView = objUcDocumentView
        objUcDocumentView.PopulateDocumentView(m_objSpecification)
    End Sub

    ''' <summary>
    ''' Returns a collection of sections to print
    ''' </summary>
    ''' <param name="bGetSelectedSections">If TRUE, return ONLY selected section, if FALSE return ALL sections</param>
    ''' <returns>Collection: Collection containing the sections to print</returns>
    ''' <remarks></remarks>
    Public Function GetSectionsToPrint(Optional ByVal bGetSelectedSections As Boolean = False) As Collection
        ' Starts as an empty collection, so callers get no sections rather than Nothing when there
        ' is no document view.
        Dim c As New Collection

        If Not m_ucDocumentView Is Nothing Then
            c = m_ucDocumentView.GetSectionsToPrint(bGetSelectedSections)
        End If
        Return c
    End Function

    ''' <summary>
    ''' Returns the count of sections to print
    ''' </summary>
    ''' <param name="bGetSelectedSections">If TRUE, return ONLY selected section, if FALSE return ALL sections</param>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Function GetSectionsToPrintCount(Optional ByVal bGetSelectedSections As Boolean = False) As Integer
        ' With no document view the function ends without a Return and yields Integer's default of
        ' 0, which gives RunReport a progress maximum of 0.
        If Not m_ucDocumentView Is Nothing Then
            Return m_ucDocumentView.GetSectionsToPrintCount(bGetSelectedSections)
        End If
    End Function


    ''' <summary>
    ''' Forwards the view's ItemClicked to listeners of this class.
    ''' </summary>
    Private Sub m_ucDocumentView_ItemClicked() Handles m_ucDocumentView.ItemClicked
        RaiseEvent ItemClicked()
    End Sub

    'Print the selected schedules
    Private Sub PrintSelectedSchedules(ByVal colSchedulesToPrint As Collection)
        'Process all required keys
        If colSchedulesToPrint Is Nothing Then Exit Sub
        If colSchedulesToPrint.Count < 0 Then Exit Sub

        Dim objItemDetails As clsItemDetails
        Dim objSheet As Worksection
        Dim strGroupKey As String
        Dim strSectionKey As String
        Dim strTempFile As String

        ' Each schedule that is not checked out is exported to a temporary .xls, printed through
        ' its file association and then deleted. The first failed export stops the remaining
        ' schedules.
        For Each objItemDetails In colSchedulesToPrint
            strGroupKey = objItemDetails.GroupKey
            strSectionKey = objItemDetails.SectionKey

            'Get the appropriate worksection object
            objSheet = m_objSpecification.Groups(strGroupKey).Worksections(strSectionKey)

            If Not objSheet.IsCheckedOut Then
                'create temp file name
                strTempFile = System.IO.Path.GetTempFileName

                ' GetTempFileName creates an empty .tmp file, which is removed so the same name
                ' with .xls in place of .tmp can be used; for example, "tmp4F2.tmp" becomes
                ' "tmp4F2.xls".
                If System.IO.File.Exists(strTempFile) Then
                    System.IO.File.Delete(strTempFile)
                End If
                strTempFile = strTempFile.Replace(".tmp", ".xls")


                ' The Boolean result of ExportAndShowExcelTable decides between printing the file
                ' and showing the install message.
                If objSheet.ExportAndShowExcelTable(strTempFile) Then
                    'Print the file
                    PrintTempExcelFile(strTempFile)
                    'Clean up the xls temp file
                    System.IO.File.Delete(strTempFile)
                Else
                    MsgBox("Please ensure Microsoft Excel is installed to view schedules.", MsgBoxStyle.Exclamation, modPublicValues.GetProductName())
                    Return
                End If

            Else
                'Prompt user that sheet cannot be printed as it is currently still checked-out
                MsgBox("Schedule '" & objSheet.Title & "' cannot be printed as it is already open for editing.", MsgBoxStyle.Information, modPublicValues.GetProductName())
            End If
        Next

    End Sub

    ''' <summary>
    ''' This prints through the shell "Print" verb of the file's association, then blocks until
    ''' that process exits so the caller can delete the file afterwards. A failure is reported.
    ''' </summary>
    Private Sub PrintTempExcelFile(ByVal strTempFileName As String)
        Try

            ' start process
            Dim objProcess As New Diagnostics.Process

            ' prepare process info
            With objProcess.StartInfo
                .Verb = "Print"
                .FileName = strTempFileName
                ' Shell execution must be on for the Print verb to be used at all.
                .UseShellExecute = True
                .CreateNoWindow = False
            End With

            ' start process
            ' If the shell hands the file to a process that is already running, Start returns
            ' False and there is no process to wait for.
            If objProcess.Start() Then
                objProcess.WaitForExit()
            End If

        Catch exError As Exception
            MsgBox("There was a problem printing the schedule." & vbNewLine & vbNewLine & exError.Message, MsgBoxStyle.Exclamation, modPublicValues.GetProductName())
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a top-level window titled "Microsoft Excel" and posts WM_QUIT to it, which ends the
    ''' message loop of that window's thread; the result of the post is not checked.
    ''' </summary>
    Private Sub CloseExcel()
        Dim lhw As Long, m As Long
        Dim strCaption As String = "Microsoft Excel", strClass As String = ""

        ' Find the window with the class name and window
        ' name specified previously.
        lhw = FindWindow(strClass, strCaption)

        ' Send the WM_QUIT message to the window.
        m = PostMessage(lhw, WM_QUIT, 0&, 0&)

    End Sub

    Public Sub CleanupOnError()
        '*************************************************************
        'Purpose: Write any code used to clean up the form used in
        '         this object specifically in this area.  Could be
        '         used more widespread in the objects PRIVATE area.
        '
        'Inputs:	None
        '
        'Outputs:	Clean up forms and other objects
        '*************************************************************

        Try
            ' If no progress form exists, this line throws and control goes to the trace log in
            ' the catch, leaving the two fields below as they were.
            If m_frmProgress.Visible Then m_frmProgress.Close()
            m_ucDocumentView = Nothing
            m_arMainReport = Nothing

            Exit Sub

        Catch ex As Exception
            WriteTraceMessage(modTraceLog.TraceLevel.FATAL, "Could not clean up after print error. Error message: " & ex.Message, "clsPublisher.CleanupOnError()")
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the shared progress form when the specification exporter starts; the maximum of 100
    ''' holds only until InitialiseProgressBar supplies the real item count.
    ''' </summary>
    Private Sub m_objSpecExporter_ExportStarted() Handles m_objSpecExporter.ExportStarted
        m_bCancelOperation = False

        m_frmProgress = New frmProgressBar
        m_frmProgress.Text = "Processing Document..."
        m_frmProgress.ShowInTaskbar = False
        m_frmProgress.CancelButtonVisible = True
        m_frmProgress.InfoText = "Initialising..."
        With m_frmProgress.GetProgressBarUc
            .Minimum = 0
            .Maximum = 100
        End With

        System.Windows.Forms.Application.DoEvents()
        m_frmProgress.Show()
        m_frmProgress.BringToFront()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closes the progress form once the exporter reports that it has finished.
    ''' </summary>
    Private Sub m_objSpecExporter_ExportFinished() Handles m_objSpecExporter.ExportFinished
        If Not m_frmProgress Is Nothing Then m_frmProgress.Close()
    End Sub

    ''' <summary>
    ''' Relies on ExportStarted having created m_frmProgress first, since the form is used here
    ''' without a null check.
    ''' </summary>
    Private Sub m_objSpecExporter_InitialiseProgressBar(ByVal intNumItemsToProcess As Integer) Handles m_objSpecExporter.InitialiseProgressBar
        With m_frmProgress.GetProgressBarUc
            .Minimum = 0
            .Maximum = intNumItemsToProcess
        End With

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The exporter passes an absolute count, so the bar is set to that value rather than
    ''' incremented as in the report handler. Cancel sets the shared flag, asks the exporter to stop
    ''' and closes the form.
    ''' </summary>
    Private Sub m_objSpecExporter_ReportProgress(ByVal strGroupKey As String, ByVal strWorksectionKey As String, ByVal intItemsProcessed As Integer) Handles m_objSpecExporter.ReportProgress
        'Update progress bar values
        If Not m_frmProgress Is Nothing Then
            m_frmProgress.InfoText = "Processing section: " & strGroupKey & strWorksectionKey
            m_frmProgress.SetPBValue(intItemsProcessed)

            'Check for cancellation of the process
            If m_frmProgress.CancelOperation Then
                m_bCancelOperation = True
                m_objSpecExporter.CancelExport()
                m_frmProgress.Close()
            End If

            ' Keeps the form responsive, including its cancel button, between exporter progress
            ' events.
            Application.DoEvents()
        End If
    End Sub

End Class
