' Turns a schedule, reference specification or preliminaries document into a report and sends it
' to preview, printer or an export file. ShowPrintWizard fills and opens the modal options form.
' While that form is open, its events drive everything else: each preview or print calls
' GenerateReport, which picks one of four builders that run a resource XSLT over the document's
' sections and hand the result to an ActiveReports layout. The finished report is kept in m_report
' so that preview, export and ExportForEmail can reuse it. Export also writes text, keynote and
' database files straight from the document without building a report, and style sheets are read
' from and written to a shared XML settings file as StyleSheet elements.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports SchedData
Imports SchedData.clsScheduleDocument
Imports System.Text
Imports System.IO
Imports DataDynamics.ActiveReports.Export.Pdf
Imports DataDynamics.ActiveReports.Export.Rtf
Imports System.Data.OleDb
Imports System.Windows.Forms

''' <summary>
''' The publish manager class coordinates the creation and output of documents from the 
''' QUAVOVEX Scheduler typeset when neccesary.
''' </summary>
''' <remarks></remarks>
Public Class PublishManager
    Implements IDisposable

    'stores the QUAVOVEX document details.
    Private m_objQUAVOVEXDocument As iQUAVOVEXDocument

    'option window
    Private WithEvents m_frmPrintOptions As frmPrintOptions

    'preview window
    Private WithEvents m_frmPrev As frmPreview

    ''' <summary>
    ''' Last generated ActiveReports document, shared by print, preview, Export and ExportForEmail.
    ''' Handlers set it to Nothing before a run that must rebuild it; a value that is not Nothing is
    ''' otherwise reused as it is.
    ''' </summary>
    Private m_report As DataDynamics.ActiveReports.Document.Document

    'Use to stop display forms for windowless processing
    Private m_boolExport As Boolean

    'The owner form for this manager.
    Private m_Owner As IWin32Window

    ''' <summary>
    ''' Class constructor default, avoids the need to load details immediatly after object creation.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'Required for the Dispose Method.
        disposedValue = False
    End Sub

    ''' <summary>
    ''' Class constructor, stores the iQUAVOVEXDocument details.
    ''' </summary>
    ''' <param name="printDocument">The document to be printed </param>
    ''' <remarks></remarks>
    Public Sub New(ByVal printDocument As iQUAVOVEXDocument, ByVal owner As IWin32Window, Optional ByVal bExport As Boolean = False)
        'Required for the Dispose Method.
        disposedValue = False
        ' The manager takes ownership of the document, because Dispose below also disposes it.
        ' bExport is handed on to the options form, and while it is True the form's print action
        ' opens Export instead of printing.
        m_objQUAVOVEXDocument = printDocument
        m_boolExport = bExport
        m_Owner = owner
    End Sub

    ''' <summary>
    ''' Displays the print wizard 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowPrintWizard(ByVal initalDocumentView As PrintDocumentType)
        ' A new options form is created on each call, and the WithEvents handlers below attach to
        ' this instance. Later steps read SelectedDocumentType from the form rather than this
        ' argument.
        m_frmPrintOptions = New frmPrintOptions(initalDocumentView)

        ' Maps display text to a key. For example, a section with key A10 and title Site becomes
        ' the entry "A10 Site". Dictionary.Add throws if two sections produce the same text. The
        ' trade list stays Nothing except in the schedule branch.
        Dim dSectionsKeyValuePair As New Dictionary(Of String, String)
        Dim dNamedPrintList As List(Of String) = Nothing
        ' The cast in each branch assumes the stored document matches the view: prelims needs a
        ' clsPrelimDocument and both other views a clsScheduleDocument, else DirectCast throws
        ' InvalidCastException.
        If initalDocumentView = PrintDocumentType.Prelims Then
            Dim strDefaultValue As String = ""
            For Each s As clsPrelimSection In DirectCast(m_objQUAVOVEXDocument, clsPrelimDocument).PrintableSections
                ' For prelims the value also carries the initial selection: it is the section key
                ' when SectionChecked is set, and an empty string otherwise.
                If s.SectionChecked Then
                    strDefaultValue = s.SectionKey()
                Else
                    strDefaultValue = ""
                End If
                dSectionsKeyValuePair.Add(s.SectionKey & " " & s.SectionTitle, strDefaultValue)
            Next
        ElseIf initalDocumentView = PrintDocumentType.RefSpec Then
            ' Every reference specification section is offered, keyed by its SectionKey. Unlike
            ' prelims, there is no per-section checked state here.
            For Each s As clsRefSpecSectionLite In DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).RefSpec.AllSections()
                dSectionsKeyValuePair.Add(s.SectionKey & " " & s.SectionTitle, s.SectionKey)
            Next
        Else
            ' Schedule headings are keyed by ID rather than Number, so the text shown and the
            ' value returned differ. Only this branch supplies the trade names used by the trades
            ' report option.
            For Each s As SDHeading In DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).GetHeadings()
                dSectionsKeyValuePair.Add(s.Number & " " & s.Title, s.ID)
            Next
            dNamedPrintList = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).Trades
        End If
        ' [Enum].GetName yields the member name; for example, PrintDocumentType.RefSpec gives
        ' "RefSpec". That name must match the literals passed to GetNamedPrintStyleSheet elsewhere
        ' in this class. The form receives the Clone result, and its changes come back through the
        ' ApplySettings event.
        m_frmPrintOptions.SetUpPrintOptions(dSectionsKeyValuePair, _
                                            m_objQUAVOVEXDocument.GetNamedPrintStyleSheet([Enum].GetName(initalDocumentView.GetType(), initalDocumentView)).Clone, _
                                            dNamedPrintList, m_boolExport)

        ' Modal call: control stays here until the form closes. Every preview, print, export and
        ' style sheet action in between runs through the event handlers below while this call
        ' waits.
        m_frmPrintOptions.ShowDialog(m_Owner)
    End Sub

    'Tidy up the options form
    Private Sub m_frmPrintOptions_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles m_frmPrintOptions.FormClosed
        If m_frmPrintOptions.DialogResult <> DialogResult.Cancel Then
        End If
    End Sub

    'get teh pagePrelims document based on teh selection section list
    ''' <summary>
    ''' Generate the required document based on the selection from the printOptions form.
    ''' </summary>
    ''' <returns>Returns true if the function worked successfully.</returns>
    ''' <remarks></remarks>
    Private Function GenerateReport(ByVal pDocType As PrintDocumentType, Optional ByVal exportSheet As clsPrintStyleSheet = Nothing) As Boolean
        ' The Try/Finally puts the cursor back to default even when a builder throws. The
        ' exception itself is not caught here and reaches the caller.
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' The builder is chosen from the form's current SelectedDocumentType, and for a
            ' schedule of work the trades flag picks between the trades report and the full
            ' schedule. If no case matches, m_report keeps whatever it held before.
            Select Case m_frmPrintOptions.SelectedDocumentType
                Case PrintDocumentType.RefSpec
                    m_report = GenerateReportRefSpec(exportSheet)
                Case PrintDocumentType.Prelims
                    m_report = GenerateReportPrelims(exportSheet)
                Case PrintDocumentType.ScheduleOfWork
                    If m_frmPrintOptions.PrintTradesReport Then
                        m_report = GenerateReportTrades(exportSheet)
                    Else
                        m_report = GenerateReportScheduleOfWork(exportSheet)
                    End If
            End Select

            'If the processing was successful.
            If Not modProgress.ProgressCanceled AndAlso (Not m_report Is Nothing) Then
                'Dispose of progress form at thsi point..
                modProgress.HideProgress()
                ' Success needs both a report and no cancellation on the progress form. A builder
                ' returns Nothing when the user declines the incomplete-items prompt or when the
                ' stored document is the wrong kind.
                Return True
            Else
                ' The progress form is hidden on this path too, so a cancelled or declined run
                ' doesn't leave it on screen.
                modProgress.HideProgress()
                Return False
            End If
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    'Handles generating the report and displaying the preview.
    ''' <summary>
    ''' Generates the selected report then displays a preview of the report to screen using the preview form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_frmPrintOptions_PreviewDocument() Handles m_frmPrintOptions.PreviewDocument
        'Load and Show Preview form.

        m_report = Nothing
        ' m_report is cleared first so the preview always shows a freshly built report. DoEvents
        ' lets the options form repaint before the long build starts.
        Application.DoEvents()
        If GenerateReport(m_frmPrintOptions.SelectedDocumentType) Then
            ' The preview receives the built report and is owned by the options form. Its Export
            ' event is handled below and works with this same m_report.
            m_frmPrev = New frmPreview(m_report)
            Cursor.Current = Cursors.Default
            m_frmPrev.ShowDialog(m_frmPrintOptions)
        End If
        ' EnableButtons runs whether generation succeeded or not.
        m_frmPrintOptions.EnableButtons()
    End Sub

    'Handles generating the report and printing to the perfered printer.
    ''' <summary>
    ''' Generates the selected report then prints to the perfered printer.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_frmPrintOptions_PrintDocument() Handles m_frmPrintOptions.PrintDocument
        Application.DoEvents()
        m_report = Nothing
        ' In export mode the print action does not print; Export is opened instead. Because
        ' m_report was just cleared, Export builds the report itself for PDF and RTF.
        If Not m_boolExport Then
            If GenerateReport(m_frmPrintOptions.SelectedDocumentType) Then
                ' Only reached when GenerateReport returned True, so m_report is set here.
                m_report.Print()
            End If
        Else
            Export()
        End If
        m_frmPrintOptions.EnableButtons()
    End Sub
    
    'change print settings based on user sleciotn from print options
    ''' <summary>
    ''' Sets the various print options based on data on the printOptions.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_frmPrintOptions_ApplySettings(ByVal sStyleSheet As clsPrintStyleSheet) Handles m_frmPrintOptions.ApplySettings
        ' Writes the chosen settings back through SavePrintSettings, which skips the call when no
        ' document is held.
        SavePrintSettings(sStyleSheet)
    End Sub

    'handles loading style sheets.
    ''' <summary>
    ''' Handles the load StyleSheet button on the PrintOptions form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_frmPrintOptions_LoadStyleSheet() Handles m_frmPrintOptions.LoadStyleSheet
        Try
            Dim dlgOpenFile As New OpenFileDialog
            Dim strLoadFileName As String

            Dim xddData As New Xml.XmlDocument
            Dim xeStyleSheet As Xml.XmlElement

            'Setup dialog
            With dlgOpenFile
                ' The load and save handlers use the same .nbspxml extension. One settings file
                ' can hold one StyleSheet element per document type.
                .Filter = "Print Settings Files (*.nbspxml)|*.nbspxml"
                .FilterIndex = 1
                .Multiselect = False
                .CheckFileExists = True
            End With

            If dlgOpenFile.ShowDialog = DialogResult.OK Then
                'Load details
                strLoadFileName = dlgOpenFile.FileName
                ' From here on, any failure, such as a file that isn't well-formed XML or a sheet
                ' the constructor rejects, lands in the Catch and shows only the generic message.
                xddData.Load(strLoadFileName)
                'Find style sheet for this document type.
                Dim strDocType As String
                ' These names must match the id attributes written by the save handler and the
                ' names passed to GetNamedPrintStyleSheet. Any type other than Prelims or RefSpec
                ' is treated as ScheduleOfWork.
                Select Case m_frmPrintOptions.SelectedDocumentType
                    Case PrintDocumentType.Prelims
                        strDocType = "Prelims"
                    Case PrintDocumentType.RefSpec
                        strDocType = "RefSpec"
                    Case Else
                        strDocType = "ScheduleOfWork"
                End Select
                ' For RefSpec, for example, the query becomes //StyleSheet[@id='RefSpec'], which
                ' selects the first matching element anywhere in the file. If the file holds none
                ' for this type, nothing changes and no message is shown.
                Dim strXPath As String = "//StyleSheet[@id='%1']"
                strXPath = strXPath.Replace("%1", strDocType)
                xeStyleSheet = xddData.SelectSingleNode(strXPath)
                If Not xeStyleSheet Is Nothing Then
                    'if sStyleSheet found..
                    'Setup XML document.
                    Dim xddLoader As New Xml.XmlDocument
                    ' The element is copied into its own XmlDocument so clsPrintStyleSheet
                    ' receives it as the document root. The same new sheet object then replaces
                    ' the document's named sheet and is given to the form to refresh its display.
                    xddLoader.LoadXml(xeStyleSheet.OuterXml)
                    'Create styleSheet.
                    Dim sStyleSheet As New clsPrintStyleSheet(xddLoader, strDocType)
                    'Update the named styleSheet in the document.
                    m_objQUAVOVEXDocument.ReplaceNamedPrintStyleSheet(strDocType, sStyleSheet)
                    'Refresh teh form.
                    m_frmPrintOptions.RefreshStyleSheet(sStyleSheet)
                End If
            End If
        Catch e As Exception
            MessageBox.Show("Unable to load print settings file", "", MessageBoxButtons.OK)
        End Try
    End Sub

    'handles saving style sheets.
    ''' <summary>
    ''' Handles the Save Stylesheet button on the printOptions form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_frmPrintOptions_SaveStyleSheet() Handles m_frmPrintOptions.SaveStyleSheet
        ' Merges the current document type's style sheet into a settings file, keeping any entries
        ' for other types that the file already holds.
        Try
            Dim dlgSaveFile As New SaveFileDialog
            Dim strSaveFileName As String

            Dim xddData As New Xml.XmlDocument
            Dim xeStyleSheet As Xml.XmlElement

            With dlgSaveFile
                .Filter = "Print Settings Files (*.nbspxml)|*.nbspxml"
                .FilterIndex = 1
                ' With OverwritePrompt off, picking an existing file gives no warning; the file is
                ' loaded and updated below rather than replaced blindly.
                .OverwritePrompt = False
                .CheckPathExists = True
            End With

            If dlgSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Save File
                strSaveFileName = dlgSaveFile.FileName
                ' An existing file is loaded so its other StyleSheet elements survive. A new file
                ' starts from an empty PrintSettings root declared as Windows-1252.
                If My.Computer.FileSystem.FileExists(strSaveFileName) Then
                    xddData.Load(strSaveFileName)
                Else
                    xddData.LoadXml("<?xml version=""1.0"" encoding=""Windows-1252"" ?><PrintSettings version=""0.1""/>")
                End If
                Dim strDocType As String
                Dim strDocWording As String
                ' Same name mapping as the load handler, plus the wording for the notice shown
                ' below.
                Select Case m_frmPrintOptions.SelectedDocumentType
                    Case PrintDocumentType.Prelims
                        strDocType = "Prelims"
                        strDocWording = "prelimiaries document"
                    Case PrintDocumentType.RefSpec
                        strDocType = "RefSpec"
                        strDocWording = "reference specification document"
                    Case Else
                        strDocType = "ScheduleOfWork"
                        strDocWording = "schedule of work document"
                End Select

                Dim strXPath As String = "//StyleSheet[@id='%1']"
                strXPath = strXPath.Replace("%1", strDocType)
                ' Nothing here means the file has no sheet for this type yet, which later selects
                ' AppendChild over ReplaceChild.
                xeStyleSheet = xddData.SelectSingleNode(strXPath)

                Dim strMessage As String
                strMessage = "This action will update the style settings for the %1." & vbNewLine
                strMessage &= "If any other QUAVOVEX document styles have been saved in this file they will not be lost."
                strMessage = strMessage.Replace("%1", strDocWording)
                ' The notice has only an OK button, so the save always goes ahead once a file has
                ' been chosen.
                MessageBox.Show(strMessage, "QUAVOVEX Scheduler Publisher", _
                               MessageBoxButtons.OK, MessageBoxIcon.Information)

                'Retrieve the style sheets for saving.
                Dim sStyleSheet As clsPrintStyleSheet = m_objQUAVOVEXDocument.GetNamedPrintStyleSheet(strDocType)
                'Insert the style sheet into the document
                Dim xeTemp As Xml.XmlElement
                ' ImportNode with deep set to True copies the sheet's root element and all its
                ' children into xddData. A node belonging to another XmlDocument can't be inserted
                ' directly.
                xeTemp = xddData.ImportNode(sStyleSheet.GetStyleSheetForSaving.DocumentElement, True)
                If xeStyleSheet Is Nothing Then
                    xddData.DocumentElement.AppendChild(xeTemp)
                Else
                    ' ReplaceChild works only when the found element is a direct child of the
                    ' PrintSettings root, as elements appended by this handler are. Otherwise it
                    ' throws, and the generic error message appears.
                    xddData.DocumentElement.ReplaceChild(xeTemp, xeStyleSheet)
                End If
                ' The whole file is rewritten, including the other StyleSheet elements loaded
                ' earlier.
                xddData.Save(strSaveFileName)
            End If
        Catch e As Exception
            MessageBox.Show("Unable to save print settings file", "", MessageBoxButtons.OK)
        End Try
    End Sub

#Region "Generate Text File"

#Region "Trades"

    'build the trades report from the required data.
    ''' <summary>
    ''' Generates and returns the trades report. Processes the sections of the schedule document
    ''' that are relevant to the trade selected by the user on the form.
    ''' Data is transformed from the stored XML data to allow user formating.
    ''' </summary>
    ''' <returns>generated trades report document</returns>
    ''' <remarks></remarks>
    Private Function GenerateReportTrades(Optional ByVal exportSheet As clsPrintStyleSheet = Nothing) As Document
        ' The documentType test guards the implicit conversion on the next lines. A prelims
        ' document yields Nothing, which GenerateReport treats as failure.
        If m_objQUAVOVEXDocument.documentType = iQUAVOVEXDocument.QUAVOVEXDocumentType.Schedule Then
            Dim documentClass As clsScheduleDocument
            documentClass = m_objQUAVOVEXDocument

            Dim lstH As List(Of SDHeading)
            ' Only headings that GetReleventSectionsByTrade returns for the trade chosen on the
            ' form are laid out.
            lstH = documentClass.GetReleventSectionsByTrade(m_frmPrintOptions.GetTradeToPrint, False)
            Dim progStep As Integer
            ' The progress range counts each heading plus what GetSubHeadingCount(True) reports
            ' for it. For example, 3 headings reporting 2, 0 and 4 give 3 + 6 = 9 steps.
            progStep = lstH.Count

            For Each h As SDHeading In lstH
                progStep += h.GetSubHeadingCount(True)
            Next

            'Check fo incomplete entries.
            If m_frmPrintOptions.CheckForIncompeteItems Then
                ' This check runs before any progress form appears, so answering No just returns
                ' Nothing.
                If Not CheckScheduleForIncompleatInserts(documentClass) Then
                    Return Nothing
                End If
            End If

            'Initalise Transform object on XslCompiledTransform.
            Dim xcTransform As New Xml.Xsl.XslCompiledTransform()
            'bit faffy, but easier to read :P
            Dim xddStyleSheet As New Xml.XmlDocument
            ' The XSLT comes from resources. XsltSettings(True, True) enables the document()
            ' function and embedded script for it.
            xddStyleSheet.LoadXml(My.Resources.XSL_Trades)
            xcTransform.Load(xddStyleSheet.DocumentElement, New Xml.Xsl.XsltSettings(True, True), Nothing)

            'setup progress controls.
            InitProgress(progStep, "Processing Document...", "Initialising...")

            Application.DoEvents()
            ' The progress form is owned by the options form while that form is visible, and by
            ' m_Owner otherwise, for example during ExportForEmail, where the options form is
            ' never shown.
            If m_frmPrintOptions.Visible Then
                ShowProgress(m_frmPrintOptions)
            Else
                ShowProgress(m_Owner)
            End If
            Application.DoEvents()
            'Responsible for applying the style sheets to the output report.
            Dim sStyleSheet As clsPrintStyleSheet

            ' An export sheet, when given, takes the place of the stored one. Trades reports use
            ' the ScheduleOfWork sheet; there is no separate trades sheet.
            If exportSheet Is Nothing Then
                'Load normal style sheet.
                sStyleSheet = documentClass.GetNamedPrintStyleSheet("ScheduleOfWork")
            Else
                sStyleSheet = exportSheet
            End If
            'set report title.
            Dim strTitle As String
            strTitle = My.Computer.FileSystem.GetName(documentClass.FileName)
            ' For example, FileName C:\Jobs\House.sdl with trade Plumbing gives the title "House -
            ' Trades Report - Plumbing". A name without .sdl is used unchanged, with no suffix.
            strTitle = strTitle.Replace(".sdl", " - Trades Report - " & m_frmPrintOptions.GetTradeToPrint)
            sStyleSheet.DocTitle = strTitle
            ' The title is written both to the sheet's DocTitle and to the TitleText option of its
            ' Title style.
            sStyleSheet.GetSelectedStyle("Title").SetExtraOptions("TitleText", strTitle)

            'print schedule level.
            Dim objArReportSchedule As New arTradesReport(lstH, xcTransform, sStyleSheet, m_frmPrintOptions.GetTradeToPrint)
            objArReportSchedule.SetLicense(GetArWebKey)
            ' Cancellation is checked again after the layout object is created and before Run, so
            ' a cancel pressed on the progress form during setup stops the run. Run does the
            ' actual page layout.
            If modProgress.ProgressCanceled Then
                Return Nothing
            End If
            objArReportSchedule.Run()
            Return objArReportSchedule.Document
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Schedule"

    ''' <summary>
    ''' Counts placeholder text left in visible schedule properties and asks whether to continue; it
    ''' returns False only when the user answers No. The XML checked follows the same selection
    ''' rules as the text export: reduced selection first, then trade, else everything.
    ''' </summary>
    Private Function CheckScheduleForIncompleatInserts(ByVal objSchedDoc As clsScheduleDocument) As Boolean
        'Check fo incomplete entries.
        Dim xddScheduleDoc As New Xml.XmlDocument
        If m_frmPrintOptions.PrintReducedSelection Then
            xddScheduleDoc = objSchedDoc.GetSectionsForTextExport(m_frmPrintOptions.GetSelectedSections)
        Else
            If m_frmPrintOptions.PrintTradesReport Then
                xddScheduleDoc = objSchedDoc.GetSectionsForTextExportByTrade(m_frmPrintOptions.GetTradeToPrint)
            Else
                xddScheduleDoc = objSchedDoc.GetSectionsForTextExport(Nothing)
            End If
        End If
        ' A property matching more than one query is counted once per query, so the totals are
        ' match counts rather than distinct properties.
        Dim intInserts As Integer = 0
        Dim intMissingValues As Integer = 0
        ' A Name containing 'Insert Name', a Value containing 'Insert Value' and an empty Value
        ' all add to intInserts. A Value containing '???' adds to intMissingValues. Only
        ' properties whose Hidden attribute is the string 'False' are counted, and XPath
        ' contains() is case-sensitive.
        Dim xnlProperties As Xml.XmlNodeList = xddScheduleDoc.SelectNodes("//Property[contains(@Name, 'Insert Name') and @Hidden= 'False']")
        intInserts += xnlProperties.Count
        xnlProperties = xddScheduleDoc.SelectNodes("//Property[contains(@Value, 'Insert Value') and @Hidden= 'False']")
        intInserts += xnlProperties.Count
        xnlProperties = xddScheduleDoc.SelectNodes("//Property[contains(@Value, '???') and @Hidden= 'False']")
        intMissingValues += xnlProperties.Count
        xnlProperties = xddScheduleDoc.SelectNodes("//Property[@Value= '' and @Hidden= 'False']")
        intInserts += xnlProperties.Count
        ' For example, 2 insert matches and 1 '???' match produce the lines "used 2 times" and
        ' "used once". A count of zero adds no line.
        If intInserts > 0 OrElse intMissingValues > 0 Then
            Dim strMessage As String
            strMessage = "A number of items in the document appear to be incomplete:" & vbTab & vbNewLine & vbNewLine
            If intInserts > 1 Then
                strMessage &= "- The text ""Insert default value"" or ""Insert name"" is used " & intInserts & " times" & vbNewLine
            ElseIf intInserts = 1 Then
                strMessage &= "- The text ""Insert default value"" or ""Insert name"" is used once" & vbNewLine
            End If
            If intMissingValues > 1 Then
                strMessage &= "- The default text ""???"" is used " & intMissingValues & " times" & vbNewLine
            ElseIf intMissingValues = 1 Then
                strMessage &= "- The default text ""???"" is used once" & vbNewLine
            End If
            strMessage &= vbNewLine & "Do you want to continue?"
            If MessageBox.Show(strMessage, "QUAVOVEX Scheduler", _
                  MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                Return False
            End If
        End If
        ' Also reached when nothing incomplete is found, in which case no prompt appears.
        Return True
    End Function

    'build the schedule of work report from the required data.
    ''' <summary>
    ''' Generates and returns the schedule of work report. Processes the data from the schedule document
    ''' based on the criteria set by the user on the form, either complete document or sections.
    ''' Data is transformed from the stored XML data to allow user formating.
    ''' </summary>
    ''' <returns>generated schedule of work report document</returns>
    ''' <remarks></remarks>
    Private Function GenerateReportScheduleOfWork(Optional ByVal exportSheet As clsPrintStyleSheet = Nothing) As Document
        ' Follows the same sequence as the trades builder, with two differences: headings come
        ' from the form's section selection or from the whole document, and progress is
        ' initialised before the incomplete check.
        If m_objQUAVOVEXDocument.documentType = iQUAVOVEXDocument.QUAVOVEXDocumentType.Schedule Then
            Dim documentClass As clsScheduleDocument
            documentClass = m_objQUAVOVEXDocument

            Dim lstH As List(Of SDHeading)
            If m_frmPrintOptions.PrintReducedSelection Then
                lstH = documentClass.GetSelectedSections(m_frmPrintOptions.GetSelectedSections)
                Dim progStep As Integer
                progStep = lstH.Count()
                For Each h As SDHeading In lstH
                    progStep += h.GetSubHeadingCount(True)
                Next
                'setup progress controls.
                InitProgress(progStep, "Processing Document...", "Initialising...")
            Else
                ' For the whole document, the progress range comes from
                ' GetTotalNumberOfHeadings(True) instead of summing each heading.
                lstH = documentClass.GetHeadings()
                'setup progress controls.
                InitProgress(documentClass.GetTotalNumberOfHeadings(True), "Processing Document...", "Initialising...")
            End If

            'Check fo incomplete entries.
            If m_frmPrintOptions.CheckForIncompeteItems Then
                ' Declining here returns Nothing after InitProgress has run. GenerateReport still
                ' calls HideProgress on that path.
                If Not CheckScheduleForIncompleatInserts(documentClass) Then
                    Return Nothing
                End If
            End If

            'Initalise Transform object on XslCompiledTransform.
            Dim xcTransform As New Xml.Xsl.XslCompiledTransform()
            'bit faffy, but easier to read :P
            Dim xddStyleSheet As New Xml.XmlDocument
            ' The schedule layout uses the XSL_Schedule resource with the same XsltSettings as the
            ' other report builders.
            xddStyleSheet.LoadXml(My.Resources.XSL_Schedule)
            xcTransform.Load(xddStyleSheet.DocumentElement, New Xml.Xsl.XsltSettings(True, True), Nothing)

            Application.DoEvents()
            If m_frmPrintOptions.Visible Then
                ShowProgress(m_frmPrintOptions)
            Else
                ShowProgress(m_Owner)
            End If
            Application.DoEvents()
            'Responsible for applying the style sheets to the output report.
            Dim sStyleSheet As clsPrintStyleSheet

            If exportSheet Is Nothing Then
                'Load normal style sheet.
                sStyleSheet = documentClass.GetNamedPrintStyleSheet("ScheduleOfWork")
            Else
                sStyleSheet = exportSheet
            End If
            'set report title.
            Dim strTitle As String
            ' For example, C:\Jobs\House.sdl gives the title "House - Schedule of Work".
            strTitle = My.Computer.FileSystem.GetName(documentClass.FileName)
            strTitle = strTitle.Replace(".sdl", " - Schedule of Work")
            sStyleSheet.DocTitle = strTitle
            sStyleSheet.GetSelectedStyle("Title").SetExtraOptions("TitleText", strTitle)

            'print schedule level.
            Dim objArReportSchedule As New arSchedule(lstH, xcTransform, sStyleSheet)
            objArReportSchedule.SetLicense(modConsts.GetArWebKey)
            If modProgress.ProgressCanceled Then
                Return Nothing
            End If
            ' Run lays out the pages; the returned Document becomes m_report in GenerateReport.
            objArReportSchedule.Run()
            Return objArReportSchedule.Document
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Prelims"

    ''' <summary>
    ''' Prelims counterpart of the schedule check. It searches the value attribute of Frag elements
    ''' for 'Insert details', 'select from list' and '???', counted separately, with no Hidden
    ''' filter and no trade option. Matching is case-sensitive, so only that exact casing counts.
    ''' </summary>
    Private Function CheckPrelimsForIncompleatInserts(ByVal objPrlmDoc As clsPrelimDocument) As Boolean
        'Check fo incomplete entries.
        Dim xddPrelimsDoc As New Xml.XmlDocument
        If m_frmPrintOptions.PrintReducedSelection Then
            xddPrelimsDoc = objPrlmDoc.GetSectionsForTextExport(m_frmPrintOptions.GetSelectedSections)
        Else
            xddPrelimsDoc = objPrlmDoc.GetSectionsForTextExport(Nothing)
        End If
        Dim intInserts As Integer = 0
        Dim intSelects As Integer = 0
        Dim intMissingValues As Integer = 0
        Dim xnlFragments As Xml.XmlNodeList = xddPrelimsDoc.SelectNodes("//Frag[contains(@value, 'Insert details')]")
        intInserts += xnlFragments.Count
        xnlFragments = xddPrelimsDoc.SelectNodes("//Frag[contains(@value, 'select from list')]")
        intSelects += xnlFragments.Count
        xnlFragments = xddPrelimsDoc.SelectNodes("//Frag[contains(@value, '???')]")
        intMissingValues += xnlFragments.Count
        ' The prompt appears when any count is positive. For example, counts 0, 3 and 1 give the
        ' "Select from list" line with 3 times and the "???" line with once.
        If intInserts > 0 OrElse intSelects > 0 OrElse intMissingValues > 0 Then
            Dim strMessage As String
            strMessage = "A number of items in the document appear to be incomplete:" & vbTab & vbNewLine & vbNewLine
            If intInserts > 1 Then
                strMessage &= "- The default text ""Insert details"" is used " & intInserts & " times" & vbNewLine
            ElseIf intInserts = 1 Then
                strMessage &= "- The default text ""Insert details"" is used once" & vbNewLine
            End If
            If intSelects > 1 Then
                strMessage &= "- The default text ""Select from list"" is used " & intSelects & " times" & vbNewLine
            ElseIf intSelects = 1 Then
                strMessage &= "- The default text ""Select from list"" is used once" & vbNewLine
            End If
            If intMissingValues > 1 Then
                strMessage &= "- The default text ""???"" is used " & intMissingValues & " times" & vbNewLine
            ElseIf intMissingValues = 1 Then
                strMessage &= "- The default text ""???"" is used once" & vbNewLine
            End If
            strMessage &= vbNewLine & "Do you want to continue?"
            If MessageBox.Show(strMessage, "QUAVOVEX Scheduler Preliminaries", _
                  MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                Return False
            End If
        End If
        Return True
    End Function

    'build the prelims report from the required data.
    ''' <summary>
    ''' Generates and returns the prelims report. Processes the data from the prelims document
    ''' based on the criteria set by the user on the form, either complete document or sections.
    ''' Data is transformed from the stored XML data to allow user formating.
    ''' </summary>
    ''' <returns>generated prelims report document</returns>
    ''' <remarks></remarks>
    Private Function GenerateReportPrelims(Optional ByVal exportSheet As clsPrintStyleSheet = Nothing) As Document
        ' Only a prelims document passes this test; a schedule document returns Nothing.
        If m_objQUAVOVEXDocument.documentType = iQUAVOVEXDocument.QUAVOVEXDocumentType.Prelims Then
            Dim documentClass As clsPrelimDocument
            documentClass = m_objQUAVOVEXDocument

            Dim lstp As List(Of clsPrelimSection)
            ' Reduced selection passes the form's selected keys to GetSelectedSections; otherwise
            ' every printable section is used. Either way, the progress range is simply the
            ' section count.
            If m_frmPrintOptions.PrintReducedSelection Then
                lstp = documentClass.GetSelectedSections(m_frmPrintOptions.GetSelectedSections)
            Else
                lstp = documentClass.PrintableSections()
            End If

            'Check fo incomplete entries.
            If m_frmPrintOptions.CheckForIncompeteItems Then
                If Not CheckPrelimsForIncompleatInserts(documentClass) Then
                    Return Nothing
                End If
            End If

            'Initalise Transform object on XslCompiledTransform.
            Dim xcTransform As New Xml.Xsl.XslCompiledTransform()
            'bit faffy, but easier to read :P
            Dim xddStyleSheet As New Xml.XmlDocument
            xddStyleSheet.LoadXml(My.Resources.XSL_Prelims)
            xcTransform.Load(xddStyleSheet.DocumentElement, New Xml.Xsl.XsltSettings(True, True), Nothing)

            'setup progress controls.
            InitProgress(lstp.Count, "Processing Document...", "Initialising...")

            ' As in the other builders, the progress owner depends on whether the options form is
            ' visible.
            Application.DoEvents()
            If m_frmPrintOptions.Visible Then
                ShowProgress(m_frmPrintOptions)
            Else
                ShowProgress(m_Owner)
            End If
            Application.DoEvents()
            'Responsible for applying the style sheets to the output report.
            Dim sStyleSheet As clsPrintStyleSheet

            ' The Prelims sheet is used unless an export sheet is passed, which Export does for
            ' RTF.
            If exportSheet Is Nothing Then
                'Load normal style sheet.
                sStyleSheet = documentClass.GetNamedPrintStyleSheet("Prelims")
            Else
                sStyleSheet = exportSheet
            End If
            'set report title.
            Dim strTitle As String
            strTitle = My.Computer.FileSystem.GetName(documentClass.FileName)
            ' For example, Site.plm gives the title "Site"; the prelims title carries no suffix.
            strTitle = strTitle.Replace(".plm", "")
            sStyleSheet.DocTitle = strTitle
            sStyleSheet.GetSelectedStyle("Title").SetExtraOptions("TitleText", strTitle)

            'print prelims level.
            Dim objArReportPrelims As New arPrelims(lstp, xcTransform, sStyleSheet)
            objArReportPrelims.SetLicense(GetArWebKey)
            ' Same cancellation check before Run as in the other builders.
            If modProgress.ProgressCanceled Then
                Return Nothing
            End If
            objArReportPrelims.Run()
            Return objArReportPrelims.Document
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "ReferenceSpec"

    'build the reference specification report from the required data.
    ''' <summary>
    ''' Generates and returns the reference specification report. Processes the reference specification of the schedule document
    ''' based on the criteria set by the user on the form, either complete document or sections.
    ''' Data is transformed from the stored XML data to allow user formating.
    ''' </summary>
    ''' <returns>generated reference specification report document</returns>
    ''' <remarks></remarks>
    Private Function GenerateReportRefSpec(Optional ByVal exportSheet As clsPrintStyleSheet = Nothing) As Document
        ' Reference specifications are read from a schedule document, so the same type test
        ' applies. Unlike the other builders, this one makes no incomplete-items check.
        If m_objQUAVOVEXDocument.documentType = iQUAVOVEXDocument.QUAVOVEXDocumentType.Schedule Then
            Dim documentClass As clsScheduleDocument
            documentClass = m_objQUAVOVEXDocument

            Dim lstRSS As List(Of clsRefSpecSectionLite)
            If m_frmPrintOptions.PrintReducedSelection Then
                lstRSS = documentClass.RefSpec.GetSelectedSections(m_frmPrintOptions.GetSelectedSections)
            Else
                ' Sections come from the document's RefSpec object, and the progress range is
                ' their count.
                lstRSS = documentClass.RefSpec.AllSections
            End If

            'Initalise Transform object on XslCompiledTransform.
            Dim xcTransform As New Xml.Xsl.XslCompiledTransform()
            'bit faffy, but easier to read :P
            Dim xddStyleSheet As New Xml.XmlDocument()
            xddStyleSheet.LoadXml(My.Resources.XSL_RefSpec)
            xcTransform.Load(xddStyleSheet.DocumentElement, New Xml.Xsl.XsltSettings(True, True), Nothing)

            'setup progress controls.
            InitProgress(lstRSS.Count(), "Processing Document...", "Initialising...")

            Application.DoEvents()
            If m_frmPrintOptions.Visible Then
                ShowProgress(m_frmPrintOptions)
            Else
                ShowProgress(m_Owner)
            End If
            Application.DoEvents()
            'Responsible for applying the style sheets to the output report.
            Dim sStyleSheet As clsPrintStyleSheet
            If exportSheet Is Nothing Then
                'Load normal style sheet.
                sStyleSheet = documentClass.GetNamedPrintStyleSheet("RefSpec")
            Else
                sStyleSheet = exportSheet
            End If
            'set report title.
            Dim strTitle As String
            strTitle = My.Computer.FileSystem.GetName(documentClass.FileName)
            ' For example, House.sdl gives the title "House - Reference Specification".
            strTitle = strTitle.Replace(".sdl", " - Reference Specification")
            sStyleSheet.DocTitle = strTitle
            sStyleSheet.GetSelectedStyle("Title").SetExtraOptions("TitleText", strTitle)

            'print reference specification level.
            Dim arReportRefSpec As New arRefSpec(lstRSS, xcTransform, sStyleSheet)
            arReportRefSpec.SetLicense(GetArWebKey)
            If modProgress.ProgressCanceled Then
                Return Nothing
            End If
            ' Run lays out the pages, and the resulting Document is handed back to GenerateReport.
            arReportRefSpec.Run()
            Return arReportRefSpec.Document
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Handle Settings Saving"
    'change those settings.
    ''' <summary>
    ''' Sets the various print options based on data on the printOptions.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SavePrintSettings(ByVal sStyleSheet As clsPrintStyleSheet)
        ' With no document held there is nothing to save, and the call is skipped without a
        ' message.
        If Not m_objQUAVOVEXDocument Is Nothing Then
            m_objQUAVOVEXDocument.SavePrintSettings(sStyleSheet)
        End If
    End Sub
#End Region

#End Region

#Region "Export handling"
    ''' <summary>
    ''' The preview's Export button uses the same path as export mode, so a report built for the
    ''' preview can be reused for PDF.
    ''' </summary>
    Private Sub m_frmPrev_Export() Handles m_frmPrev.Export
        Export()
    End Sub

    ''' <summary>
    ''' Asks for a format and a file, then writes it. TXT and the keynote formats write from the
    ''' document directly and return early. PDF and RTF export an ActiveReports document: PDF reuses
    ''' m_report when one exists, and RTF always rebuilds it with headers and footers blanked.
    ''' </summary>
    Private Sub Export()
        Dim isSched As Boolean = False
        Dim isPrev As Boolean = False
        ' frmExportOptions receives only whether this is a schedule of work and whether the trades
        ' report is chosen.
        If m_frmPrintOptions.SelectedDocumentType = PrintDocumentType.ScheduleOfWork Then
            isSched = True
        End If
        Dim frmExportOptions As New frmExportOptions(isSched, m_frmPrintOptions.PrintTradesReport)
        Dim passwordProtected As Boolean = False
        Dim strPassword As String = ""
        Dim sStyleSheet As clsPrintStyleSheet = Nothing
        Dim cashColTotal As Integer = 0
        Dim titlePage As Integer = 0
        Dim docTOC As Boolean = False
        Dim FCentre As String = ""
        Dim FLeft As String = ""
        Dim FRight As String = ""
        Dim HCentre As String = ""
        Dim HLeft As String = ""
        Dim HRight As String = ""

        'show export form.
        If frmExportOptions.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim eExportType As frmExportOptions.ExportOptions
            eExportType = frmExportOptions.ExportSelected
            passwordProtected = frmExportOptions.PasswordProtected
            strPassword = frmExportOptions.Password

            ' Each format sets its own dialog title, filter and extension. strExt also feeds the
            ' suggested file name and the PDF and RTF success message.
            Dim dlgSaveFile As New SaveFileDialog
            Dim strExt As String = ""
            Select Case frmExportOptions.ExportSelected
                Case frmExportOptions.ExportOptions.PDF
                    With dlgSaveFile
                        .Title = "Export To PDF File"
                        .Filter = "Portable Document Format(*.pdf)|*.pdf"
                        .FilterIndex = 1
                        strExt = ".pdf"
                    End With
                Case frmExportOptions.ExportOptions.RTF
                    With dlgSaveFile
                        .Title = "Export To RTF File"
                        .Filter = "Rich Text Format(*.rtf)|*.rtf"
                        .FilterIndex = 1
                        strExt = ".rtf"
                    End With
                Case frmExportOptions.ExportOptions.TXT
                    With dlgSaveFile
                        .Title = "Export To TXT File"
                        .Filter = "Plain Text(*.txt)|*.txt"
                        .FilterIndex = 1
                        strExt = ".txt"
                    End With
                ' RVT writes a .txt file, SPC a .spc file and MDB a .mdb database copied from a
                ' template.
                Case frmExportOptions.ExportOptions.RVT
                    With dlgSaveFile
                        .Title = "Export To Keynote File"
                        .Filter = "Keynote Text(*.txt)|*.txt"
                        .FilterIndex = 1
                        strExt = ".txt"
                    End With
                Case frmExportOptions.ExportOptions.SPC
                    With dlgSaveFile
                        .Title = "Export To Keynote File"
                        .Filter = "Keynote Text(*.SPC)|*.SPC"
                        .FilterIndex = 1
                        strExt = ".spc"
                    End With
                Case frmExportOptions.ExportOptions.MDB
                    With dlgSaveFile
                        .Title = "Export To Keynote File"
                        .Filter = "Keynote database(*.MDB)|*.MDB"
                        .FilterIndex = 1
                        strExt = ".mdb"
                    End With
            End Select
            With dlgSaveFile
                .CheckPathExists = True
                .AddExtension = True
            End With
            ' The suggested name swaps the source extension for the export one, and the matching
            ' style sheet is fetched. For example, C:\Jobs\House.sdl exported as a reference
            ' specification to PDF suggests C:\Jobs\House - Reference Specification.pdf. Replace
            ' changes every occurrence of the extension text in the path.
            Select Case m_frmPrintOptions.SelectedDocumentType
                Case PrintDocumentType.Prelims
                    dlgSaveFile.FileName = Me.m_objQUAVOVEXDocument.FileName.Replace(".plm", strExt)
                    sStyleSheet = m_objQUAVOVEXDocument.GetNamedPrintStyleSheet("Prelims")
                Case PrintDocumentType.RefSpec
                    dlgSaveFile.FileName = Me.m_objQUAVOVEXDocument.FileName.Replace(".sdl", " - Reference Specification" & strExt)
                    sStyleSheet = m_objQUAVOVEXDocument.GetNamedPrintStyleSheet("RefSpec")
                Case PrintDocumentType.ScheduleOfWork
                    dlgSaveFile.FileName = Me.m_objQUAVOVEXDocument.FileName.Replace(".sdl", strExt)
                    sStyleSheet = m_objQUAVOVEXDocument.GetNamedPrintStyleSheet("ScheduleOfWork")
            End Select
            ' The path is split into folder and name, then joined again with CombinePath before
            ' the dialog shows it.
            dlgSaveFile.FileName = My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.GetParentPath(dlgSaveFile.FileName), My.Computer.FileSystem.GetName(dlgSaveFile.FileName))

            'show export dialog, must be like preview to stay on top!
            If dlgSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim strReportToExportTo As String = dlgSaveFile.FileName
                ' An empty name from the dialog ends the export with nothing written.
                If (strReportToExportTo = "") Then
                    Exit Sub
                End If

                'Initalise the export object.
                Dim objExport As Object

                ' objExport is declared As Object, so the property and Export calls on it are late
                ' bound and resolved at run time against PdfExport or RtfExport.
                Select Case frmExportOptions.ExportSelected
                    Case frmExportOptions.ExportOptions.PDF
                        objExport = New PdfExport()
                        objExport.ExportBookmarks = True 'as before dev's esxports with bookmarks
                        ' Encryption needs both the password option and a non-empty password; with
                        ' an empty password the file is exported without security settings.
                        If passwordProtected Then
                            'Set the pdf password
                            If strPassword <> "" Then
                                objExport.Security.UserPassword = strPassword
                                objExport.Security.Encrypt = True
                                objExport.Security.Use128Bit = True
                            End If
                        End If
                        ' Clearing the sheet keeps any existing m_report for PDF, so a previewed
                        ' report is exported as shown. Only when none exists is one built, using
                        ' the stored sheet.
                        sStyleSheet = Nothing
                    Case frmExportOptions.ExportOptions.RTF
                        objExport = New RtfExport()
                        ' The current values are saved here so they can be restored after the
                        ' build. DisplayTitlePage is saved and restored but not changed.
                        cashColTotal = sStyleSheet.CashColumnTotal
                        titlePage = sStyleSheet.DisplayTitlePage
                        docTOC = sStyleSheet.DisplayTOC
                        FCentre = sStyleSheet.FooterCentre
                        FLeft = sStyleSheet.FooterLeft
                        FRight = sStyleSheet.FooterRight
                        HCentre = sStyleSheet.HeaderCentre
                        HLeft = sStyleSheet.HeaderLeft
                        HRight = sStyleSheet.HeaderRight
                        ' For RTF the report is built with a zero cash column total, a table of
                        ' contents, and empty headers and footers.
                        sStyleSheet.CashColumnTotal = 0
                        sStyleSheet.DisplayTOC = True
                        sStyleSheet.FooterCentre = ""
                        sStyleSheet.FooterLeft = ""
                        sStyleSheet.FooterRight = ""
                        sStyleSheet.HeaderCentre = ""
                        sStyleSheet.HeaderLeft = ""
                        sStyleSheet.HeaderRight = ""
                    Case frmExportOptions.ExportOptions.TXT
                        ' Text and keynote exports don't use m_report and return from Export
                        ' straight after writing.
                        ExportToText(strReportToExportTo)
                        Exit Sub
                    Case frmExportOptions.ExportOptions.MDB, frmExportOptions.ExportOptions.RVT, _
                        frmExportOptions.ExportOptions.SPC
                        ExportToKeynote(strReportToExportTo, frmExportOptions.ExportSelected)
                        Exit Sub
                End Select

                ' A sheet that is not Nothing means RTF, so the report is always rebuilt with the
                ' adjusted sheet. Otherwise GenerateReport runs only when no report exists yet,
                ' and boolValid keeps its True default.
                If Not sStyleSheet Is Nothing Then
                    m_report = Nothing
                End If
                Dim boolValid As Boolean = True
                If m_report Is Nothing Then
                    ' GenerateReport passes sStyleSheet on to the builder as its export sheet.
                    boolValid = GenerateReport(m_frmPrintOptions.SelectedDocumentType, sStyleSheet)
                End If
                ' Restoring runs after both a successful and a cancelled build, so the sheet gets
                ' back the values saved before the RTF changes.
                If Not sStyleSheet Is Nothing Then
                    sStyleSheet.CashColumnTotal = cashColTotal
                    sStyleSheet.DisplayTitlePage = titlePage
                    sStyleSheet.DisplayTOC = docTOC
                    sStyleSheet.FooterCentre = FCentre
                    sStyleSheet.FooterLeft = FLeft
                    sStyleSheet.FooterRight = FRight
                    sStyleSheet.HeaderCentre = HCentre
                    sStyleSheet.HeaderLeft = HLeft
                    sStyleSheet.HeaderRight = HRight
                End If
                ' A Nothing report means generation produced nothing, and no message is shown
                ' here.
                If Not m_report Is Nothing Then
                    'Export report to selected file.
                    Try
                        Dim strMessage As String
                        ' boolValid can be False while m_report is set, for example when the
                        ' progress form reports cancellation after a report was built. In that
                        ' case the user sees "Export cancelled" and no file is written.
                        If boolValid Then
                            strMessage = "Export successful. Do you want to open the saved " & strExt & " file?"
                        Else
                            strMessage = "Export cancelled."
                            MessageBox.Show(strMessage, "Export", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If

                        ' The file is written before the user is asked whether to open it. IO
                        ' errors such as a locked target file land in the handlers below.
                        objExport.Export(m_report, strReportToExportTo)

                        Dim objProcess As New Process()
                        ' Yes starts the file with the program associated with its type. A failure
                        ' there only shows a warning; the exported file stays in place.
                        If MessageBox.Show(strMessage, "Export", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            Try
                                objProcess.EnableRaisingEvents = False
                                objProcess.StartInfo.FileName = strReportToExportTo
                                objProcess.Start()
                            Catch excError As Exception
                                MessageBox.Show("Open file operation unsuccessful." & vbNewLine & excError.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            End Try
                        End If

                    Catch ioErr As IO.IOException
                        Dim strMessage As String
                        ' A locked-file error gets its own message. The test relies on the
                        ' framework's English message text.
                        If ioErr.Message.Contains("used by another process") Then
                            strMessage = "Export unsuccessful. Please ensure the file exporting to is not currently open."
                            MessageBox.Show(strMessage & vbNewLine & vbNewLine & ioErr.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Else
                            strMessage = "Export unsuccessful."
                            MessageBox.Show(strMessage & vbNewLine & ioErr.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        End If

                    Catch excError As Exception
                        ' Any other error from exporting or opening the file shows the generic
                        ' message together with the exception text.
                        Dim strMessage As String
                        strMessage = "Export unsuccessful."
                        MessageBox.Show(strMessage & vbNewLine & excError.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End Try
                Else
                    'do nothing, error shoudl be handled elsewhere.
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the constructions under the schedule headings as keynotes in one of three formats,
    ''' then offers to open the file. For a trades report the method returns without writing or
    ''' asking anything.
    ''' </summary>
    Private Sub ExportToKeynote(ByVal strFileToExportTo As String, ByVal exportType As frmExportOptions.ExportOptions)
        Dim lstHead As List(Of SchedData.SDHeading)

        If m_frmPrintOptions.SelectedDocumentType = PrintDocumentType.ScheduleOfWork Then
            lstHead = New List(Of SchedData.SDHeading)
            If m_frmPrintOptions.PrintTradesReport Then
                Exit Sub
            ElseIf m_frmPrintOptions.PrintReducedSelection Then
                ' Headings follow the same selection rule as the schedule report: the form's
                ' selected sections, or every heading.
                lstHead = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).GetSelectedSections(m_frmPrintOptions.GetSelectedSections)
            Else
                lstHead = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).GetHeadings()
            End If

            If exportType = frmExportOptions.ExportOptions.RVT Then
                ' RVT layout, tab separated: a line with 1 and the document name, a group line
                ' with A, SCHEDULE OF WORK and 1, then one line per construction with its number,
                ' title and group A. For example, construction 1.2 titled "Strip out" gives 1.2,
                ' tab, STRIP OUT, tab, A.
                Dim objRVTWriter As New IO.StreamWriter(strFileToExportTo)
                Dim sbRVT As New StringBuilder()
                sbRVT.AppendLine("1" & vbTab & Path.GetFileNameWithoutExtension(m_objQUAVOVEXDocument.FileName))
                sbRVT.AppendLine("A" & vbTab & "SCHEDULE OF WORK" & vbTab & "1")
                For Each objHead As SchedData.SDHeading In lstHead
                    ' GetConstructions(True) supplies the entries written under each heading; the
                    ' heading lines themselves are not written.
                    For Each objChild As SchedData.SDConstruction In objHead.GetConstructions(True)
                        sbRVT.AppendLine(objChild.Number & vbTab & objChild.Title & vbTab & "A")
                    Next
                Next
                ' Upper-casing covers the whole text, including the document name on the first
                ' line.
                objRVTWriter.Write(sbRVT.ToString().ToUpper())
                objRVTWriter.Flush()
                objRVTWriter.Close()
                objRVTWriter = Nothing
            ElseIf exportType = frmExportOptions.ExportOptions.SPC Then
                Dim objSPCWriter As New IO.StreamWriter(strFileToExportTo)
                Dim sbSPC As New StringBuilder()
                ' SPC layout: the document name, a blank line, DIV 1 SCHEDULE OF WORK, another
                ' blank line, then number*title for each construction, such as 1.2*STRIP OUT after
                ' upper-casing.
                sbSPC.AppendLine(Path.GetFileNameWithoutExtension(m_objQUAVOVEXDocument.FileName))
                sbSPC.AppendLine(vbNewLine & "DIV 1 SCHEDULE OF WORK" & vbNewLine)
                For Each objHead As SchedData.SDHeading In lstHead
                    For Each objChild As SchedData.SDConstruction In objHead.GetConstructions(True)
                        sbSPC.AppendLine(objChild.Number & "*" & objChild.Title)
                    Next
                Next
                objSPCWriter.Write(sbSPC.ToString().ToUpper())
                objSPCWriter.Flush()
                objSPCWriter.Close()
                objSPCWriter = Nothing
            ElseIf exportType = frmExportOptions.ExportOptions.MDB Then
                ' A failed database export has already shown its own message, so Return skips the
                ' success prompt.
                If Not ExportToMDB(strFileToExportTo, lstHead) Then
                    Return
                End If
            End If
        End If
        ' Reached after any format written above. RVT and SPC don't catch write errors here, so
        ' those pass to the caller.
        Dim objProcess As New Process()
        Dim strMessage As String = "Export successful. Do you want to open the saved file?"
        If MessageBox.Show(strMessage, "Export", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            Try
                objProcess.EnableRaisingEvents = False
                objProcess.StartInfo.FileName = strFileToExportTo
                objProcess.Start()
            Catch excError As Exception
                MessageBox.Show("Open file operation unsuccessful." & vbNewLine & excError.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a keynote database by copying the template from resources to the target path and
    ''' filling it through the Jet OLE DB provider. Returns True on success; on failure it closes
    ''' the connection, shows the error and returns False.
    ''' </summary>
    Private Function ExportToMDB(ByVal strFileToExportTo As String, ByVal lstHead As List(Of SchedData.SDHeading)) As Boolean
        Dim objOleDbConnection As OleDbConnection = Nothing
        Try

            ' FileMode.Create truncates an existing file, so the template replaces whatever was at
            ' that path before the connection opens it.
            Dim objBinWriter As New IO.BinaryWriter(IO.File.Open(strFileToExportTo, IO.FileMode.Create))
            objBinWriter.Write(My.Resources.KeynotesTemplate)
            objBinWriter.Flush()
            objBinWriter.Close()
            objBinWriter = Nothing

            ' OLE DB parameters are positional: each ? is bound in the order Parameters.Add is
            ' called, not by the names given. Group, Key, Note and Parent Group are bracketed in
            ' the column lists.
            Dim GROUP_INSERT As String = "INSERT INTO Groups (ID, Parent, [Group], Description, MODIFIED) VALUES (?, ?, ?, ?, ?)"
            Dim KEY_INSERT As String = "INSERT INTO Keynotes (ID, [Key], [Note], [Parent Group]) VALUES (?, ?, ?, ?)"
            Dim strSQLInsert As String
            Dim objOleDbCommand As OleDbCommand
            Dim strFileConnection As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFileToExportTo & ";"
            Dim i As Integer

            objOleDbConnection = New OleDbConnection(strFileConnection)
            objOleDbConnection.Open()

            Dim strName As String
            Dim strMessage As String
            strName = Path.GetFileNameWithoutExtension(Me.m_objQUAVOVEXDocument.FileName) & " keynotes"
            strMessage = strName & " created using QUAVOVEX Scheduler " & Now().ToShortDateString()
            ' The template must hold a Fingerprint row with ID 1. Its display name becomes, for
            ' example, "House keynotes", and its description appends the current short date.
            strSQLInsert = "UPDATE Fingerprint SET DisplayName=?, Description=? WHERE ID=1"

            objOleDbCommand = New OleDbCommand(strSQLInsert, objOleDbConnection)
            With objOleDbCommand
                .Parameters.Add(New OleDbParameter("DisplayName", strName))
                .Parameters.Add(New OleDbParameter("Description", strMessage))
                .ExecuteNonQuery()
            End With

            objOleDbCommand = New OleDbCommand(GROUP_INSERT, objOleDbConnection)

            'Add in the initial code.
            With objOleDbCommand
                ' One group is inserted with ID 1, parent 0 and code A. Every keynote below points
                ' to it through Parent Group 1.
                .Parameters.Add(New OleDbParameter("ID", 1))
                .Parameters.Add(New OleDbParameter("Parent", 0))
                .Parameters.Add(New OleDbParameter("Group", "A"))
                .Parameters.Add(New OleDbParameter("Description", "SCHEDULE OF WORK"))
                .Parameters.Add(New OleDbParameter("MODIFIED", False))
                .ExecuteNonQuery()
            End With

            ' IDs number keynotes consecutively across all headings; for example, headings with 2
            ' and 3 constructions produce IDs 1 to 5. A new command is made for each row so
            ' parameters don't build up.
            i = 0
            For Each objHead As SchedData.SDHeading In lstHead

                For Each objChild As SchedData.SDConstruction In objHead.GetConstructions(True)
                    i += 1
                    objOleDbCommand = New OleDbCommand(KEY_INSERT, objOleDbConnection)
                    With objOleDbCommand
                        .Parameters.Add(New OleDbParameter("ID", i))
                        .Parameters.Add(New OleDbParameter("Key", objChild.Number))
                        .Parameters.Add(New OleDbParameter("Note", objChild.Title))
                        .Parameters.Add(New OleDbParameter("Parent Group", 1))
                        .ExecuteNonQuery()
                    End With

                Next
            Next
            ' The connection is closed here on success and in the Catch on failure.
            If Not objOleDbConnection Is Nothing Then
                objOleDbConnection.Close()
                objOleDbConnection = Nothing
            End If
            Return True
        Catch excError As Exception
            If Not objOleDbConnection Is Nothing Then
                objOleDbConnection.Close()
                objOleDbConnection = Nothing
            End If
            MessageBox.Show("Export unsuccessful." & vbNewLine & excError.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the text export by running a resource XSLT over the document's section XML, then
    ''' offers to open the file. Each branch stamps the file name without its extension onto the
    ''' root as ProjTitle for the stylesheet to use; for example, House.sdl gives House.
    ''' </summary>
    Private Sub ExportToText(ByVal strFileToExportTo As String)
        'setup file
        'Load data... 
        'Get and transform the data
        Dim xddStyleSheet As New Xml.XmlDocument()
        Dim xmlTextExportTemp As Xml.XmlDocument

        ' The stylesheet and data source are chosen per document type. Types other than Prelims
        ' and RefSpec fall to the schedule branch, which alone handles the trades option.
        Select Case m_frmPrintOptions.SelectedDocumentType
            Case PrintDocumentType.Prelims
                'prelims
                xddStyleSheet.LoadXml(My.Resources.XSL_ExportTextPrelims)
                'GetSectionsForTextExport()
                If m_frmPrintOptions.PrintReducedSelection Then
                    xmlTextExportTemp = DirectCast(m_objQUAVOVEXDocument, clsPrelimDocument) _
                        .GetSectionsForTextExport(m_frmPrintOptions.GetSelectedSections)
                    xmlTextExportTemp.DocumentElement.SetAttribute("ProjTitle", _
                        My.Computer.FileSystem.GetName(m_objQUAVOVEXDocument.FileName).Replace(".plm", ""))
                Else
                    xmlTextExportTemp = DirectCast(m_objQUAVOVEXDocument, clsPrelimDocument).GetSectionsForTextExport(Nothing)
                    xmlTextExportTemp.DocumentElement.SetAttribute("ProjTitle", _
                        My.Computer.FileSystem.GetName(m_objQUAVOVEXDocument.FileName).Replace(".plm", ""))
                End If

            Case PrintDocumentType.RefSpec
                'refspec
                'Load style sheet
                xddStyleSheet.LoadXml(My.Resources.XSL_ExportTextRefSpec)
                'GetSectionsForTextExport()
                If m_frmPrintOptions.PrintReducedSelection Then
                    xmlTextExportTemp = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).RefSpec _
                        .GetSectionsForTextExport(m_frmPrintOptions.GetSelectedSections)
                    xmlTextExportTemp.DocumentElement.SetAttribute("ProjTitle", _
                        My.Computer.FileSystem.GetName(m_objQUAVOVEXDocument.FileName).Replace(".sdl", ""))
                Else
                    xmlTextExportTemp = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).RefSpec.GetSectionsForTextExport(Nothing)
                    xmlTextExportTemp.DocumentElement.SetAttribute("ProjTitle", _
                        My.Computer.FileSystem.GetName(m_objQUAVOVEXDocument.FileName).Replace(".sdl", ""))
                End If

            Case Else
                'schedule of work
                'Load style sheet
                xddStyleSheet.LoadXml(My.Resources.XSL_ExportTextSchedule)

                'GetSectionsForTextExport()
                If m_frmPrintOptions.PrintReducedSelection Then
                    xmlTextExportTemp = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument) _
                        .GetSectionsForTextExport(m_frmPrintOptions.GetSelectedSections)
                    xmlTextExportTemp.DocumentElement.SetAttribute("ProjTitle", _
                        My.Computer.FileSystem.GetName(m_objQUAVOVEXDocument.FileName).Replace(".sdl", ""))
                Else
                    ' The trades choice applies only when no reduced selection is set, matching
                    ' the order used by CheckScheduleForIncompleatInserts.
                    If m_frmPrintOptions.PrintTradesReport Then
                        xmlTextExportTemp = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).GetSectionsForTextExportByTrade(m_frmPrintOptions.GetTradeToPrint)
                        xmlTextExportTemp.DocumentElement.SetAttribute("ProjTitle", _
                            My.Computer.FileSystem.GetName(m_objQUAVOVEXDocument.FileName).Replace(".sdl", ""))
                    Else
                        xmlTextExportTemp = DirectCast(m_objQUAVOVEXDocument, clsScheduleDocument).GetSectionsForTextExport(Nothing)
                        xmlTextExportTemp.DocumentElement.SetAttribute("ProjTitle", _
                            My.Computer.FileSystem.GetName(m_objQUAVOVEXDocument.FileName).Replace(".sdl", ""))
                    End If
                End If

        End Select

        Dim xcTransform As New Xml.Xsl.XslCompiledTransform()
        'bit faffy, but easier to read :P

        Dim settings As Xml.Xsl.XsltSettings
        ' XsltSettings(False, False) disables the document() function and script for these
        ' stylesheets, unlike the report builders.
        settings = New Xml.Xsl.XsltSettings(False, False)
        xcTransform.Load(xddStyleSheet.DocumentElement, settings, Nothing)
        ' FileMode.Create replaces an existing file, and output is encoded as code page 1252
        ' through an XmlTextWriter.
        Dim objFileStream As New FileStream(strFileToExportTo, FileMode.Create)
        Dim writer As New Xml.XmlTextWriter(objFileStream, System.Text.Encoding.GetEncoding(1252))
        xcTransform.Transform(xmlTextExportTemp, Nothing, writer)
        ' Closing the writer flushes the transform output and also closes the FileStream
        ' underneath.
        writer.Close()

        Dim objProcess As New Process()
        Dim strMessage As String = "Export successful. Do you want to open the saved text file?"
        If MessageBox.Show(strMessage, "Export", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            Try
                objProcess.EnableRaisingEvents = False
                objProcess.StartInfo.FileName = strFileToExportTo
                objProcess.Start()
            Catch excError As Exception
                MessageBox.Show("Open file operation unsuccessful." & vbNewLine & excError.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs only once, and disposedValue is set True on every call, including calls
        ' with disposing False.
        If Not disposedValue Then
            If disposing Then
                If Not m_objQUAVOVEXDocument Is Nothing Then
                    ' The manager disposes the document it was given, so callers must not use that
                    ' document after disposing the manager. DirectCast throws if the document
                    ' doesn't implement IDisposable.
                    DirectCast(m_objQUAVOVEXDocument, IDisposable).Dispose()
                End If
                m_objQUAVOVEXDocument = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' SuppressFinalize tells the garbage collector that no finaliser work remains for this
        ' object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

#End Region

#Region "Retrieve Current Report"
    ''' <summary>
    ''' Builds a PDF of the given document type in the temp folder without showing any form. Returns
    ''' its full path, or an empty string when nothing was exported or an exception occurred.
    ''' </summary>
    Public Function ExportForEmail(ByVal strFileName As String, ByVal pDoc As PrintDocumentType, ByVal strPassword As String) As String
        Try
            ' The report builders read their choices from m_frmPrintOptions, so a form is created
            ' for pDoc even though it is never shown. It replaces any earlier options form.
            m_frmPrintOptions = New frmPrintOptions(pDoc)
            Dim strReportToExportTo As String
            Dim objPDFExport As New PdfExport()
            objPDFExport.ExportBookmarks = True
            If strPassword <> "" Then
                objPDFExport.Security.UserPassword = strPassword
                objPDFExport.Security.Encrypt = True
                objPDFExport.Security.Use128Bit = True
            End If
            ' For example, a strFileName of report.pdf is placed directly inside
            ' SpecialDirectories.Temp.
            strReportToExportTo = My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.SpecialDirectories.Temp, strFileName)
            ' An m_report left over from an earlier preview or export is reused as it is.
            ' Otherwise the result of GenerateReport isn't checked, and the next test on m_report
            ' decides what happens.
            If m_report Is Nothing Then
                GenerateReport(pDoc)
            End If
            If Not m_report Is Nothing Then
                objPDFExport.Export(m_report, strReportToExportTo)
                Return strReportToExportTo
            End If
        Catch excError As Exception
            Return ""
        End Try
        Return ""
    End Function
#End Region

End Class
