' Hosts the viewer's commands: publishing, help, the about box, page navigation and zoom, plus the
' handlers that let selections in the document summary drive the preview pane. Most toolbar
' buttons and menu items call the same public methods, so a host form can run each command without
' clicking. Shared state includes the open document, the selected node, a force-regeneration flag
' and a delay timer. A worksection selection starts the timer, and its tick renders the preview.
' Zoom always goes through the toolbar combo: a change of its index pushes the text to the preview
' view, and the view's zoom events write its real value back into the combo.
Imports System.ComponentModel
Imports BrabeRel
Imports SpecData2
Imports BrasaRa
Imports SchedData

Partial Public Class ucDocumentViewer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Publishes the open document
    ''' </summary>
    Public Sub PublishDocument()
        ' The Finally block checks this for Nothing, so cleanup is skipped when the dialog
        ' constructor threw before assignment.
        Dim frmOptions As BrabeRel.frmPrintOptions
        ' Records whether always-on-top was switched off for the dialog, so the Finally block
        ' knows to switch it back on.
        Dim bAlwaysOnTop As Boolean
        Dim objPublish As BrasaRa.PublishManager
        Dim objQUAVOVEXDocument As SchedData.iQUAVOVEXDocument
        Dim udtDocumentType As BrasaRa.modConsts.PrintDocumentType

        ' With no document open the call does nothing, and the cursor is left unchanged.
        If Not m_objDocument Is Nothing Then
            ' The wait cursor stays until the reset after the Select, or the reset just before the
            ' read-only early exit.
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Select Case m_objDocument.FileType
                Case clsQUAVOVEXDocument.FileTypes.SpecifierPrelims, _
                    clsQUAVOVEXDocument.FileTypes.SpecifierSpec, _
                    clsQUAVOVEXDocument.FileTypes.SpecifierStdPrelims, _
                    clsQUAVOVEXDocument.FileTypes.SpecifierStdSpec
                    ' Show the specification print dialogue.
                    Try
                        bAlwaysOnTop = False
                        ' The property setter only changes the button state. Calling the click
                        ' handler afterwards raises AlwaysOnTopClicked with False so the host can
                        ' drop its topmost setting while the modal dialog is up.
                        If AlwaysOnTop Then
                            AlwaysOnTop = False
                            Me.tsbAlwaysOnTop_Click(Me, Nothing)
                            bAlwaysOnTop = True
                        End If
                        frmOptions = New BrabeRel.frmPrintOptions(Nothing, m_objDocument.Specification, BrabeRel.modPublicMethods.enuOperationType.Print, Nothing, Nothing, Nothing, False, Nothing, False)
                        frmOptions.SetIsQuavovexPerspective(tsbAlwaysOnTop.Checked)
                        ' The handler is attached before the dialog opens and detached in the
                        ' Finally block, so the disposed form keeps no delegate pointing at this
                        ' control.
                        AddHandler frmOptions.ToolsShowHelp, AddressOf Me.HandleSpecPrintHelp
                        With frmOptions
                            ' ShowDialog blocks until the user closes the options form, and all
                            ' printing happens inside that dialog.
                            .ShowDialog(Me)
                        End With
                    Catch ex As Exception
                        ' Failures are reported to the user rather than raised to the caller, and
                        ' the Finally block still restores the window state.
                        MessageBox.Show("Error starting document publisher. Error message: " & ex.Message)
                    Finally
                        If Not frmOptions Is Nothing Then
                            RemoveHandler frmOptions.ToolsShowHelp, AddressOf Me.HandleSpecPrintHelp
                            frmOptions.Dispose()
                            frmOptions = Nothing
                            System.GC.Collect()
                        End If
                        ' Reverses the earlier switch: the setter goes back to True and the click
                        ' handler raises AlwaysOnTopClicked with True.
                        If bAlwaysOnTop Then
                            AlwaysOnTop = True
                            Me.tsbAlwaysOnTop_Click(Me, Nothing)
                        End If
                        ' Repaints this control and all its children once the modal window has
                        ' gone.
                        Invalidate(True)
                    End Try
                Case clsQUAVOVEXDocument.FileTypes.SchedulerPrelims, _
                    clsQUAVOVEXDocument.FileTypes.SchedulerSchedule
                    Try
                        bAlwaysOnTop = False
                        If AlwaysOnTop Then
                            AlwaysOnTop = False
                            Me.tsbAlwaysOnTop_Click(Me, Nothing)
                            bAlwaysOnTop = True
                        End If

                        ' Set the document type flag.
                        If m_objDocument.FileType = clsQUAVOVEXDocument.FileTypes.SchedulerSchedule Then

                            udtDocumentType = BrasaRa.modConsts.PrintDocumentType.ScheduleOfWork

                        ElseIf m_objDocument.FileType = clsQUAVOVEXDocument.FileTypes.SchedulerPrelims Then

                            udtDocumentType = BrasaRa.modConsts.PrintDocumentType.Prelims

                        End If

                        ' Open the scheduler document.
                        objQUAVOVEXDocument = m_objDocument.OpenSchedulerDocument()

                        ' If the returned document is null, the file is open elsewhere. Challenge this.
                        If objQUAVOVEXDocument Is Nothing Then
                            ' Test for access rights to the file.
                            Dim objFile As New System.IO.FileInfo(m_objDocument.FileName)

                            ' Only a read-only file gets a message and an early exit. If the
                            ' document is Nothing and the file is writable, control goes straight
                            ' to the Finally block with nothing to dispose and no message.
                            If objFile.IsReadOnly = True Then
                                ' File is read only.
                                Cursor = System.Windows.Forms.Cursors.Default

                                Try
                                    ' The message is only shown when the file is recognised as a
                                    ' scheduler file. For other types the method exits silently.
                                    If GetDocType(m_objDocument.FileName) = modGlobals.FileTypes.Scheduler Then

                                        Dim strDocumentType As String = ""
                                        Dim udtDocumentSubType As modGlobals.SchedFileTypes

                                        udtDocumentSubType = GetSchedType(m_objDocument.FileName)

                                        ' Picks the wording for the message. For example, the
                                        ' Preliminaries subtype produces "It has not been possible
                                        ' to publish the contract preliminaries. The file is read
                                        ' only."
                                        Select Case udtDocumentSubType
                                            Case modGlobals.SchedFileTypes.Scheduler
                                                strDocumentType = "schedule of work"
                                            Case modGlobals.SchedFileTypes.Preliminaries
                                                strDocumentType = "contract preliminaries"
                                            Case Else
                                                strDocumentType = "document"
                                        End Select

                                        MessageBox.Show("It has not been possible to publish the " & strDocumentType & ". The file is read only.", "Viewer - an QUAVOVEX Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    End If

                                Catch ex As Exception
                                    ' If either type lookup throws, a generic read-only message is
                                    ' shown instead, and the exit below still runs.
                                    MessageBox.Show("It has not been possible to publish this document. The file is read only.", "Viewer - an QUAVOVEX Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End Try

                                ' Exit Sub inside a Try still runs the Finally block, so
                                ' always-on-top is restored and the control repainted on this path
                                ' too.
                                Exit Sub
                            End If

                        Else

                            ' Start the document publisher, passing in the handle to this user control.
                            objPublish = New BrasaRa.PublishManager(objQUAVOVEXDocument, Me, False)

                            ' Passes the type chosen above, so the wizard starts on either the
                            ' schedule of work or the preliminaries.
                            objPublish.ShowPrintWizard(udtDocumentType)

                        End If

                    Catch ex As Exception
                        MessageBox.Show("Error starting document publisher. Error message: " & ex.Message)
                    Finally

                        ' The publish manager is disposed before the document it was given. Each
                        ' is checked for Nothing because the error and read-only paths may never
                        ' create it.
                        If Not objPublish Is Nothing Then
                            objPublish.Dispose()
                            objPublish = Nothing
                        End If

                        If Not objQUAVOVEXDocument Is Nothing Then
                            objQUAVOVEXDocument.Dispose()
                            objQUAVOVEXDocument = Nothing
                        End If

                        System.GC.Collect()

                        If bAlwaysOnTop Then
                            AlwaysOnTop = True
                            Me.tsbAlwaysOnTop_Click(Me, Nothing)
                        End If
                        Invalidate(True)
                    End Try

                ' These file types print through the embedded browser's own print dialog, with no
                ' always-on-top handling and no publisher.
                Case clsQUAVOVEXDocument.FileTypes.RecognisedOther, _
                    clsQUAVOVEXDocument.FileTypes.JobData, _
                    clsQUAVOVEXDocument.FileTypes.PDF
                    wbInfoWebBrowser.ShowPrintDialog()
            End Select
            Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Raised by the print options dialog with a topic name, which is opened as a topic in the help
    ''' file that MakeResource resolves.
    ''' </summary>
    Private Sub HandleSpecPrintHelp(ByVal strHelpFile As String)

        Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, strHelpFile)

    End Sub
    ''' <summary>
    ''' Starts afresh with no document: the open document is closed and the start page shown
    ''' </summary>
    Public Sub NewDocument()
        ' Closing the document through the close-menu handler is all a new document needs.
        mnuFileClose_Click(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Displays online help
    ''' </summary>
    Public Sub ShowHelp()
        ' While the startup page is showing, the welcome topic is opened whatever document is
        ' loaded.
        If wbStartupPage.Visible = False Then
            If Not m_objDocument Is Nothing Then
                ' Get help based on document type
                Select Case m_objDocument.Product
                    Case clsQUAVOVEXDocument.ProductTypes.CA
                        Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "NBSCAPublishing.htm")
                    Case clsQUAVOVEXDocument.ProductTypes.SchedulerPrelims, _
                        clsQUAVOVEXDocument.ProductTypes.Scheduler
                        Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "QUAVOVEXSchedulerPublishing.htm")
                    Case clsQUAVOVEXDocument.ProductTypes.Building, _
                        clsQUAVOVEXDocument.ProductTypes.EngineeringServices, _
                        clsQUAVOVEXDocument.ProductTypes.Landscape
                        Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "QUAVOVEXSpecPublishing.htm")
                    Case Else
                        ' No help available.
                        Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "ViewerWelcome.htm")
                End Select
            Else
                ' No help available.
                Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "ViewerWelcome.htm")
            End If
        Else
            ' Showing startup page; display viewer welcome page.
            Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "ViewerWelcome.htm")
        End If
    End Sub
    ''' <summary>
    ''' Shows the Viewer about box
    ''' </summary>
    Public Sub ShowAbout()
        ' The about box shows the running application's version from its assembly information.
        Dim objAbout As New QuadeLix.frmAbout("Viewer", My.Application.Info.Version.ToString)
        objAbout.ShowDialog(Me)
        ' Disposed explicitly because a form shown with ShowDialog is not disposed when it closes.
        objAbout.Dispose()
        Invalidate(True)
    End Sub

    ''' <summary>
    ''' The pin state lives only in the toolbar button. Setting it fires CheckedChanged, which swaps
    ''' the pin image, but not Click, so PinClicked is not raised. Callers that need to notify the
    ''' host raise PinClicked themselves.
    ''' </summary>
    Public Property Pin() As Boolean
        Get
            Return tsbPin.Checked
        End Get
        Set(ByVal value As Boolean)
            tsbPin.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Like Pin, setting this does not raise AlwaysOnTopClicked. PublishDocument calls the click
    ''' handler directly after changing it.
    ''' </summary>
    Public Property AlwaysOnTop() As Boolean
        Get
            Return tsbAlwaysOnTop.Checked
        End Get
        Set(ByVal value As Boolean)
            tsbAlwaysOnTop.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the full filename of the document being previewed
    ''' </summary>
    Public ReadOnly Property DocumentFileName() As String
        Get
            ' Returns an empty string rather than Nothing when no document is loaded.
            If Not m_objDocument Is Nothing Then
                Return m_objDocument.FileName
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the short description of the Specification being previewed
    ''' </summary>
    Public ReadOnly Property DocumentTitle() As String
        Get
            ' The title comes from the summary view, and is an empty string while no summary view
            ' exists.
            If Not m_objDocumentSummaryView Is Nothing Then
                Return m_objDocumentSummaryView.DocumentTitle
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Show or hide the file exit menu
    ''' </summary>
    <Description("Show or hide the file exit menu"), DefaultValue(False)> _
    Public Property ExitMenuVisible() As Boolean
        Get
            ' The backing field also decides whether the cost-tracking close request is passed on
            ' as ExitButtonClicked.
            Return m_bShowExitMenu
        End Get
        Set(ByVal Value As Boolean)
            ' The separator and the exit item are shown or hidden together, so the menu never ends
            ' in an orphan separator.
            m_bShowExitMenu = Value
            mnuFileExitSeparator.Visible = Value
            mnuFileExit.Visible = Value
        End Set
    End Property
    ''' <summary>
    ''' Show or hide the file close menu
    ''' </summary>
    <Description("Show or hide the file close menu"), DefaultValue(False)> _
    Public Property CloseMenuVisible() As Boolean
        Get
            Return m_bShowCloseMenu
        End Get
        Set(ByVal Value As Boolean)
            ' Only the close item is toggled, and no separator goes with it.
            m_bShowCloseMenu = Value
            mnuFileClose.Visible = Value
        End Set
    End Property


    ''' <summary>
    ''' Stopping the timer first cancels any delayed worksection preview still pending from an
    ''' earlier selection.
    ''' </summary>
    Private Sub m_objDocumentSummaryView_TreeViewAfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs, ByVal objNodeTag As clsNodeTag) Handles m_objDocumentSummaryView.TreeViewAfterSelect
        ' Display the appropriate report
        Me.timReportDelay.Stop()

        ' Do not perform selection logic if a document is loading.
        If m_bOpeningDocument = False Then

            Select Case objNodeTag.NodeType
                Case clsNodeTag.NodeTypes.SpecWorksection
                    ' The first selection of a worksection only records it and starts the delay
                    ' timer. The tick handler then renders the preview and clears the force flag.
                    ' Selecting the same node again skips the wait and jumps to its bookmark.
                    If Not m_objSelectedNode Is objNodeTag Then
                        ' Saves time by showing the title page preview until the user is sure that they want to select the worksection node.
                        m_objSelectedNode = objNodeTag
                        m_bForceReportGeneration = True
                        Me.timReportDelay.Start()
                    Else
                        ' Already selected - this selection is probably due to the mouse selecting the node. Jump to node.
                        Me.m_objDocumentPreviewView.JumpToBookmark(objNodeTag)
                    End If

                Case clsNodeTag.NodeTypes.SpecClause

                    ' Ensure that the parent node is selected.
                    If Not m_objSelectedNode Is objNodeTag.ParentNodeTag OrElse Not Me.arvViewer.Visible OrElse m_bForceReportGeneration = True Then
                        m_objSelectedNode = objNodeTag.ParentNodeTag
                        DisplayPreview(m_objSelectedNode)
                        m_bForceReportGeneration = False
                    End If

                    ' Drill to the clicked-on clause.
                    Me.m_objDocumentPreviewView.JumpToBookmark(objNodeTag)

                ' Every other node type is previewed immediately, with no delay.
                Case Else
                    m_objSelectedNode = objNodeTag
                    DisplayPreview(m_objSelectedNode)
            End Select

        End If
    End Sub

    Private Sub m_objDocumentSummaryView_TreeViewDoubleClick(ByVal sender As Object, ByVal e As EventArgs, ByVal objNodeTag As clsNodeTag) Handles m_objDocumentSummaryView.TreeViewDoubleClick
        ' A double-click hands the node to OpenNodeInProduct rather than changing the preview.
        OpenNodeInProduct(objNodeTag)
    End Sub

    ''' <summary>
    ''' Displays the relevant preview of the selected node
    ''' </summary>
    ''' <param name="objNodeTag">Node to preview</param>
    Private Sub DisplayPreview(ByVal objNodeTag As clsNodeTag)
        ' m_objDocument must not be Nothing, since its FileType is read straight away. The cursor
        ' is reset on every exit path below.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Select Case m_objDocument.FileType
#Region "Spec"
            Case clsQUAVOVEXDocument.FileTypes.SpecifierSpec, _
                clsQUAVOVEXDocument.FileTypes.SpecifierPrelims, _
                clsQUAVOVEXDocument.FileTypes.SpecifierStdSpec, _
                clsQUAVOVEXDocument.FileTypes.SpecifierStdPrelims
                ' A document flagged as in error shows a message and leaves the preview unchanged.
                If m_objDocument.IsError Then
                    MessageBox.Show("Error opening specification")
                    Cursor = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If

                Try
                    ' For worksection and title page nodes, the loop waits for m_objWorker to go
                    ' idle, pumping messages so the UI keeps painting.
                    If objNodeTag.NodeType = clsNodeTag.NodeTypes.SpecWorksection OrElse objNodeTag.NodeType = clsNodeTag.NodeTypes.SpecWorksection OrElse objNodeTag.NodeType = clsNodeTag.NodeTypes.SpecTitlePage Then
                        ' A worksection or a title page - wait for the worker thread to idle
                        While m_objWorker.IsBusy
                            Application.DoEvents()
                        End While
                    End If
                Catch ex As Exception
                    Cursor = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End Try

                Select Case objNodeTag.NodeType
                    Case clsNodeTag.NodeTypes.SpecWorksection
                        ' Get the group key from the parent node
                        Dim strGroupKey As String = CStr(objNodeTag.ParentNodeTag.XmlAttributes.Item("key"))
                        ' Get the worksection key from the node
                        Dim strWorksectionKey As String = CStr(objNodeTag.XmlAttributes.Item("key"))
                        ' Get the worksection title from the node
                        Dim strWorksectionTitle As String = CStr(objNodeTag.XmlAttributes.Item("title"))

                        m_objDocumentPreviewView.DisplayWorksectionPreview(m_objDocument, strGroupKey, strWorksectionKey, strWorksectionTitle)

                    Case clsNodeTag.NodeTypes.SpecSched
                        ' Schedule nodes read the same three attributes as worksections, but
                        ' render through the schedule preview.
                        Dim strGroupKey As String = CStr(objNodeTag.ParentNodeTag.XmlAttributes.Item("key"))
                        ' Get the worksection key from the node
                        Dim strWorksectionKey As String = CStr(objNodeTag.XmlAttributes.Item("key"))
                        ' Get the worksection title from the node
                        Dim strWorksectionTitle As String = CStr(objNodeTag.XmlAttributes.Item("title"))

                        Me.m_objDocumentPreviewView.DisplaySpecSchedulePreview(m_objDocument, strGroupKey, strWorksectionKey, strWorksectionTitle)

                    Case clsNodeTag.NodeTypes.SpecTitlePage
                        ' Get the document type from the clause node
                        Dim strDocumentType As String
                        ' AdditionalInfo must be a String when it is set, because DirectCast
                        ' throws InvalidCastException for any other type. Nothing becomes an empty
                        ' document type.
                        If Not objNodeTag.AdditionalInfo Is Nothing Then
                            strDocumentType = DirectCast(objNodeTag.AdditionalInfo, String)
                        Else
                            strDocumentType = ""
                        End If

                        m_objDocumentPreviewView.DisplaySpecTitlePagePreview(m_objDocument, strDocumentType)

                    Case clsNodeTag.NodeTypes.SpecSchedGroup
                        ' Group nodes of both kinds pass an empty string to their group previews.
                        m_objDocumentPreviewView.DisplaySpecScheduleGroupPreview("")

                    Case clsNodeTag.NodeTypes.SpecGroup
                        m_objDocumentPreviewView.DisplayGroupPreview(m_objDocument, "")
                End Select
#End Region
#Region "Sched Prelims"
            ' Scheduler files hand the whole node to the preview view, which chooses what to
            ' render.
            Case clsQUAVOVEXDocument.FileTypes.SchedulerPrelims
                m_objDocumentPreviewView.DisplaySchedulerPrelimsPreview(m_objDocument, objNodeTag)
#End Region
#Region "Scheduler Schedule"
            Case clsQUAVOVEXDocument.FileTypes.SchedulerSchedule
                m_objDocumentPreviewView.DisplaySchedulerPreview(m_objDocument, objNodeTag)
#End Region
#Region "Job Data"
            ' Enabling the toolbar button also enables the File menu's publish item, because
            ' mnuFile_DropDownOpening copies it. File types not listed here produce no preview.
            Case clsQUAVOVEXDocument.FileTypes.JobData
                ' Show publish toolbar item for CA job data.
                tsbPublish.Enabled = True

                m_objDocumentPreviewView.DisplayContractAdministratorJobData(m_objDocument, objNodeTag)
#End Region
        End Select
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Opens a specification node in its source application
    ''' </summary>
    ''' <param name="objNodeTag">Node to open in application</param>
    Private Sub OpenNodeInProduct(ByVal objNodeTag As clsNodeTag)
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Select Case m_objDocument.Product
            Case clsQUAVOVEXDocument.ProductTypes.Building

            Case clsQUAVOVEXDocument.ProductTypes.EngineeringServices

            Case clsQUAVOVEXDocument.ProductTypes.Landscape

            Case clsQUAVOVEXDocument.ProductTypes.Scheduler

            Case clsQUAVOVEXDocument.ProductTypes.SchedulerPrelims

        End Select
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Loading a report can reset the zoom, so the combo's value is applied again before the
    ''' navigation controls are refreshed.
    ''' </summary>
    Private Sub m_objDocumentPreviewView_ActiveReportsDocumentComplete() Handles m_objDocumentPreviewView.ActiveReportsDocumentComplete
        If m_objDocumentPreviewView.ReportViewZoom <> tsbArZoom.Text Then
            ' The load report code changes the zoom level back to the user-selected zoom level
            m_objDocumentPreviewView.ReportViewZoom = tsbArZoom.Text
        End If
        ' Update the report-navigation controls.
        m_objDocumentPreviewView.UpdateReportNavigationControls()
    End Sub

    ''' <summary>
    ''' Zoom controls are only usable for ActiveReports previews. UpdateZoomButtons then disables
    ''' whichever direction is already at its limit.
    ''' </summary>
    Private Sub m_objDocumentPreviewView_PreviewTypeChange(ByVal objPreviewType As RALLEDOR.clsDocumentPreviewView.PreviewTypes) Handles m_objDocumentPreviewView.PreviewTypeChange
        Select Case objPreviewType
            Case RALLEDOR.clsDocumentPreviewView.PreviewTypes.ActiveReports
                tsbArZoomIn.Enabled = True
                tsbArZoomOut.Enabled = True
                tsbArZoom.Enabled = True
                UpdateZoomButtons()
            Case Else
                tsbArZoomIn.Enabled = False
                tsbArZoomOut.Enabled = False
                tsbArZoom.Enabled = False
        End Select

    End Sub

    ''' <summary>
    ''' A close request from cost tracking becomes an exit only when the host has enabled the exit
    ''' menu.
    ''' </summary>
    Private Sub m_objDocumentPreviewView_CostTrackingCloseApplication() Handles m_objDocumentPreviewView.CostTrackingCloseApplication
        If m_bShowExitMenu Then
            RaiseEvent ExitButtonClicked(Me, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The page buttons delegate to the preview view, which tracks the current page.
    ''' </summary>
    Private Sub nbsbFirstPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbsbFirstPage.Click
        m_objDocumentPreviewView.MoveToFirstPage()
    End Sub

    Private Sub nbsbLastPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbsbLastPage.Click
        m_objDocumentPreviewView.MoveToLastPage()
    End Sub
    Private Sub nbsbNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbsbNextPage.Click
        m_objDocumentPreviewView.MoveToNextPage()
    End Sub

    Private Sub nbsbPreviousPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbsbPreviousPage.Click
        m_objDocumentPreviewView.MoveToPreviousPage()
    End Sub

    ''' <summary>
    ''' Follows the visibility of the report viewer panel, not the enabled state of the zoom
    ''' buttons.
    ''' </summary>
    Public ReadOnly Property ZoomControlsEnabled() As Boolean
        Get
            Return Me.pnlActiveReportsViewer.Visible
        End Get
    End Property

    ''' <summary>
    ''' Moves the combo's index and lets SelectedIndexChanged apply the zoom. With ten items, index
    ''' 9 is the top and nothing happens. If free text left the index at -1, the test passes and
    ''' zoom jumps to item 0.
    ''' </summary>
    Public Sub ZoomIn()
        If ZoomControlsEnabled() AndAlso tsbArZoom.SelectedIndex < tsbArZoom.Items.Count - 1 Then
            ' Increment zoom level
            tsbArZoom.SelectedIndex += 1
        End If

    End Sub

    ''' <summary>
    ''' At index 0, or at -1 after free text, the test fails and the zoom is left alone.
    ''' </summary>
    Public Sub ZoomOut()
        If ZoomControlsEnabled() AndAlso tsbArZoom.SelectedIndex > 0 Then
            ' Decrement zoom level
            tsbArZoom.SelectedIndex -= 1
        End If
    End Sub

    ''' <summary>
    ''' The setter does nothing while no preview view exists, and otherwise refreshes the zoom
    ''' buttons after applying the value.
    ''' </summary>
    Public Property ReportViewZoom() As String
        Get
            Return m_objDocumentPreviewView.ReportViewZoom
        End Get
        Set(ByVal value As String)
            If Not m_objDocumentPreviewView Is Nothing Then
                m_objDocumentPreviewView.ReportViewZoom = value
                UpdateZoomButtons()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Public page wrappers that let a host drive navigation without the toolbar.
    ''' </summary>
    Public Sub MoveToFirstPage()
        m_objDocumentPreviewView.MoveToFirstPage()
    End Sub
    Public Sub MoveToPreviousPage()
        m_objDocumentPreviewView.MoveToPreviousPage()
    End Sub
    Public Sub MoveToNextPage()
        m_objDocumentPreviewView.MoveToNextPage()
    End Sub
    Public Sub MoveToLastPage()
        m_objDocumentPreviewView.MoveToLastPage()
    End Sub

    Public ReadOnly Property CanMoveToPreviousPage() As Boolean
        Get
            Return m_objDocumentPreviewView.CanMoveToPreviousPage
        End Get
    End Property

    Public ReadOnly Property CanMoveToNextPage() As Boolean
        Get
            Return m_objDocumentPreviewView.CanMoveToNextPage
        End Get
    End Property

    ''' <summary>
    ''' Draws a one-pixel border just inside the client area: top, left, bottom, then right. Width
    ''' minus one keeps the lines visible, so a 200-pixel-wide panel gets its right edge at x = 199.
    ''' </summary>
    Private Sub pnlActiveReportsToolStrip_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlActiveReportsToolStrip.Paint
        With e.Graphics
            .DrawLine(System.Drawing.SystemPens.ControlDark, 0, 0, pnlActiveReportsToolStrip.ClientRectangle.Width - 1, 0)
            .DrawLine(System.Drawing.SystemPens.ControlDark, 0, 0, 0, pnlActiveReportsToolStrip.ClientRectangle.Height - 1)
            .DrawLine(System.Drawing.SystemPens.ControlDark, 0, pnlActiveReportsToolStrip.ClientRectangle.Height - 1, pnlActiveReportsToolStrip.ClientRectangle.Width - 1, pnlActiveReportsToolStrip.ClientRectangle.Height - 1)
            .DrawLine(System.Drawing.SystemPens.ControlDark, pnlActiveReportsToolStrip.ClientRectangle.Width - 1, 0, pnlActiveReportsToolStrip.ClientRectangle.Width - 1, pnlActiveReportsToolStrip.ClientRectangle.Height - 1)
        End With
    End Sub

    Private Sub pnlActiveReportsToolStrip_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlActiveReportsToolStrip.Resize
        ' Resizing does not repaint the old edges, so the whole panel is invalidated to redraw the
        ' border at the new size.
        pnlActiveReportsToolStrip.Invalidate()
    End Sub

    ''' <summary>
    ''' With Control and Shift held, the file is also shown in Explorer. Each And yields a Keys
    ''' value that converts to True when nonzero, and viewing still goes ahead afterwards.
    ''' </summary>
    Private Sub m_objDocumentPreviewView_ViewFileFromZipArchive(ByVal strFileName As String) Handles m_objDocumentPreviewView.ViewFileFromZipArchive
        Dim bSetPinned As Boolean

        ' Handle control-shift-click on a file name
        If (ModifierKeys And Keys.Control) AndAlso (ModifierKeys And Keys.Shift) Then
            ' Show the file in explorer
            ShowFileInWindowsExplorer(strFileName)
        End If

        ' The viewer is pinned only if it was not already. The host is told through PinClicked,
        ' the file is viewed, and then the pin is released only when this method set it, so a pin
        ' the user chose is left alone.
        bSetPinned = False
        ' Pin the viewer to ensure that the user can see something in the viewer other than the open document
        If Pin = False Then
            bSetPinned = True
            Pin = True
            RaiseEvent PinClicked(Me, tsbPin.Checked)
        End If

        ' View the clicked file.
        RaiseEvent ViewFileFromZipArchive(Me, strFileName)

        ' Un-pin
        If bSetPinned Then
            Pin = False
            RaiseEvent PinClicked(Me, tsbPin.Checked)
        End If


    End Sub

    Private Sub tsbOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpen.Click
        OpenDocument()
    End Sub


    ''' <summary>
    ''' Zoom changes that start in the view are copied back into the combo text.
    ''' </summary>
    Private Sub m_objDocumentPreviewView_ActiveReportsZoomChanged(ByVal strZoomLevel As String) Handles m_objDocumentPreviewView.ActiveReportsZoomChanged
        UpdateZoomComboText()
    End Sub

    ''' <summary>
    ''' Applies typed text when the combo loses focus, then reads the view's value back, so the
    ''' combo shows the zoom the view actually accepted.
    ''' </summary>
    Private Sub tsbArZoom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbArZoom.LostFocus
        ReportViewZoom = tsbArZoom.Text
        UpdateZoomComboText()
    End Sub
    ''' <summary>
    ''' The text is only rewritten when it differs from the view. It is then fully selected, so the
    ''' next keystroke replaces it.
    ''' </summary>
    Private Sub UpdateZoomComboText()
        If Not m_objDocumentPreviewView Is Nothing Then
            If Not tsbArZoom.Text = m_objDocumentPreviewView.ReportViewZoom Then
                tsbArZoom.Text = m_objDocumentPreviewView.ReportViewZoom
                tsbArZoom.SelectionStart = 0
                tsbArZoom.SelectionLength = tsbArZoom.Text.Length
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the report panel is hidden. An index of -1 from free text matches neither
    ''' end, so both buttons are enabled.
    ''' </summary>
    Private Sub UpdateZoomButtons()
        If pnlActiveReportsViewer.Visible Then
            If tsbArZoom.SelectedIndex = 0 Then
                ' Zoom-out disabled if at minimum zoom level already
                tsbArZoomOut.Enabled = False
            Else
                tsbArZoomOut.Enabled = True
            End If
            If tsbArZoom.SelectedIndex = tsbArZoom.Items.Count - 1 Then
                ' Zoom-in disabled if at maximum zoom level already
                tsbArZoomIn.Enabled = False
            Else
                tsbArZoomIn.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writing through the ReportViewZoom property applies the zoom and also refreshes the in and
    ''' out buttons.
    ''' </summary>
    Private Sub tsbArZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbArZoom.SelectedIndexChanged
        ReportViewZoom = tsbArZoom.Text
    End Sub

    Private Sub tsbPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPublish.Click
        PublishDocument()
    End Sub

    ''' <summary>
    ''' Together with the list-view handler, this keeps exactly one summary button checked. The
    ''' CheckedChanged handlers switch the display only on becoming checked, so unchecking the other
    ''' button redraws nothing.
    ''' </summary>
    Private Sub tsbDocSummaryTreeView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDocSummaryTreeView.Click
        If tsbDocSummaryListView.Checked Then
            tsbDocSummaryListView.Checked = False
        End If
        If Not tsbDocSummaryTreeView.Checked Then
            tsbDocSummaryTreeView.Checked = True
        End If
    End Sub

    Private Sub tsbDocSummaryTreeView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDocSummaryTreeView.CheckedChanged
        If tsbDocSummaryTreeView.Checked Then
            m_objDocumentSummaryView.DisplayTreeView()
        End If
    End Sub

    Private Sub tsbDocSummaryListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDocSummaryListView.Click
        If tsbDocSummaryTreeView.Checked Then
            tsbDocSummaryTreeView.Checked = False
        End If
        If Not tsbDocSummaryListView.Checked Then
            tsbDocSummaryListView.Checked = True
        End If
    End Sub

    Private Sub tsbDocSummaryListView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDocSummaryListView.CheckedChanged
        If tsbDocSummaryListView.Checked Then
            m_objDocumentSummaryView.DisplayListView()
        End If
    End Sub

    ''' <summary>
    ''' A single black line down the right edge separates the title panel from its neighbour.
    ''' </summary>
    Private Sub pnlDocSummaryTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlDocSummaryTitle.Paint
        e.Graphics.DrawLine(System.Drawing.Pens.Black, pnlDocSummaryTitle.Width - 1, 0, pnlDocSummaryTitle.Width - 1, pnlDocSummaryTitle.Height)
    End Sub

    ''' <summary>
    ''' Every "open in" button shares this handler, and OpenDocumentInApp decides the target
    ''' application.
    ''' </summary>
    Private Sub tsbOpenInApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpenInScheduler.Click, tsbOpenInLandscape.Click, tsbOpenInEngineering.Click, tsbOpenInCA.Click, tsbOpenInBuilding.Click
        OpenDocumentInApp()
    End Sub

    Private Sub tsbArZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbArZoomIn.Click
        ZoomIn()
    End Sub

    Private Sub tsbArZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbArZoomOut.Click
        ZoomOut()
    End Sub

    ''' <summary>
    ''' Runs on both user clicks and programmatic changes to Pin, so the icon always matches the
    ''' state.
    ''' </summary>
    Private Sub tsbPin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPin.CheckedChanged
        If tsbPin.Checked Then
            ' Show the pin as pinned
            tsbPin.Image = My.Resources.pin_down
        Else
            ' Show the pin as unpinned
            tsbPin.Image = My.Resources.pin_active_16
        End If
    End Sub

    ''' <summary>
    ''' Passes the button as sender, whereas the zip-archive handler raises the same event with the
    ''' control itself.
    ''' </summary>
    Private Sub tsbPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPin.Click
        RaiseEvent PinClicked(sender, tsbPin.Checked)
    End Sub

    ''' <summary>
    ''' PublishDocument calls this directly to tell the host about always-on-top changes made
    ''' through the property.
    ''' </summary>
    Private Sub tsbAlwaysOnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAlwaysOnTop.Click
        RaiseEvent AlwaysOnTopClicked(sender, tsbAlwaysOnTop.Checked)
    End Sub

    Private Sub tsbNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNew.Click
        NewDocument()
    End Sub

    Private Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        NewDocument()
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        OpenDocument()
    End Sub

    Private Sub mnuFilePublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePublish.Click
        PublishDocument()
    End Sub
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ' Raised unconditionally, because the item is only visible when ExitMenuVisible is True.
        RaiseEvent ExitButtonClicked(sender, e)
    End Sub

    Private Sub mnuFileOpenWith_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenWithCA.Click, mnuFileOpenWithBuilding.Click, mnuFileOpenWithLandscape.Click, mnuFileOpenWithES.Click, mnuFileOpenWithScheduler.Click
        OpenDocumentInApp()
    End Sub

    ''' <summary>
    ''' Menu states are copied from the toolbar each time the menu opens, so the toolbar buttons are
    ''' the single source of truth.
    ''' </summary>
    Private Sub mnuFile_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening

        mnuFilePublish.Enabled = tsbPublish.Enabled
        mnuFileOpenWithBuilding.Enabled = tsbOpenInBuilding.Enabled
        mnuFileOpenWithCA.Enabled = tsbOpenInCA.Enabled
        mnuFileOpenWithES.Enabled = tsbOpenInEngineering.Enabled
        mnuFileOpenWithLandscape.Enabled = tsbOpenInLandscape.Enabled
        mnuFileOpenWithScheduler.Enabled = tsbOpenInScheduler.Enabled

    End Sub

    Private Sub mnuHelpHelpTopics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpHelpTopics.Click
        ShowHelp()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        ShowAbout()
    End Sub

    Private Sub mnuViewZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewZoomIn.Click
        ZoomIn()
    End Sub

    Private Sub mnuViewZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewZoomOut.Click
        ZoomOut()
    End Sub

    ''' <summary>
    ''' Ticks the preset whose caption matches the combo text, ignoring case. When both zoom
    ''' directions are disabled, as outside ActiveReports previews, every preset is disabled too.
    ''' </summary>
    Private Sub mnuView_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView.DropDownOpening
        Dim objMenuItem As ToolStripMenuItem

        mnuViewZoomIn.Enabled = tsbArZoomIn.Enabled
        mnuViewZoomOut.Enabled = tsbArZoomOut.Enabled

        For Each objMenuItem In mnuViewZoom.DropDownItems
            If String.Compare(objMenuItem.Text, tsbArZoom.Text, True) = 0 Then
                objMenuItem.Checked = True
            Else
                objMenuItem.Checked = False
            End If

            If mnuViewZoomIn.Enabled = False AndAlso mnuViewZoomOut.Enabled = False Then
                objMenuItem.Enabled = False
            Else
                objMenuItem.Enabled = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the menu caption into the combo, for example the 200 item's caption.
    ''' UpdateZoomComboText then makes the combo agree with the view's current zoom.
    ''' </summary>
    Private Sub SetZoomFromMenuItem(ByVal strZoomLevel As String)
        tsbArZoom.Text = strZoomLevel
        UpdateZoomComboText()
    End Sub

    Private Sub mnuViewZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewZoom25.Click, mnuViewZoom400.Click, mnuViewZoom800.Click, mnuViewZoomWholePage.Click, mnuViewZoomPageWidth.Click, mnuViewZoom50.Click, mnuViewZoom75.Click, mnuViewZoom100.Click, mnuViewZoom200.Click, mnuViewZoom10.Click
        ' Get the clicked menu item
        Dim objMenuItem As ToolStripMenuItem

        ' TryCast returns Nothing for any sender that is not a menu item, and such clicks are
        ' ignored.
        objMenuItem = TryCast(sender, ToolStripMenuItem)

        If Not objMenuItem Is Nothing Then
            SetZoomFromMenuItem(objMenuItem.Text)
        End If

    End Sub

    ''' <summary>
    ''' Stopping first makes the timer fire once per selection. The delayed worksection preview is
    ''' then rendered and the force flag cleared.
    ''' </summary>
    Private Sub timReportDelay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timReportDelay.Tick
        Me.timReportDelay.Stop()
        DisplayPreview(m_objSelectedNode)
        m_bForceReportGeneration = False
    End Sub


End Class
