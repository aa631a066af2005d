' Loads a document's specification on a BackgroundWorker, then restores the progress UI once the
' worker finishes, and also handles closing the document, update-check results and the
' recent-files (MRU) list. DoWork never throws: it puts any exception into e.Result, and
' RunWorkerCompleted moves itself onto the UI thread before it reads that result and reports it.
' Clicking the update-check menu item sets m_boolCheckUpdates and replaces m_objOnlineUpdates, and
' GetVersionsCompleted later uses up that flag. The MRU limit is kept in the registry under
' CONST_REG_MRUKEY as "MRUTotal" and defaults to 5 when it is missing.
Imports RALLEDOR.clsDocumentPreviewView
Imports ComponentFactory.Krypton.Docking
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.Win32
Imports SchedData
Imports System.Security.Permissions
Imports System.IO
Imports System.Xml.Serialization
Imports SpecData2
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports QuadeLix

Partial Public Class ucDocumentViewer
    Inherits UserControl

#Region "Events"
    Public Delegate Sub ExitButtonClickedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' The Boolean carries the button's checked state after the click.
    ''' </summary>
    Public Delegate Sub PinClickedEventHandler(ByVal sender As Object, ByVal bButtonChecked As Boolean)
    Public Delegate Sub AlwaysOnTopClickedEventHandler(ByVal sender As Object, ByVal bButtonChecked As Boolean)
    Public Delegate Sub ViewFileFromZipArchiveEventHandler(ByVal sender As Object, ByVal strFileName As String)

#End Region


#Region "Members"

    'keeps track of whether or not to create a dummy report
    'that will load all of the Access tables into memory

    'delegate used to run worker cleanup
    Private Delegate Sub RunWorkerCompletedDelegate(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

#End Region

#Region "Constants"

    ''' <summary>
    ''' Registry subkey used by both AddItemToMRU and GetMRU, so the list and its MRUTotal limit
    ''' live in one place.
    ''' </summary>
    Private Const CONST_REG_MRUKEY As String = "MRU"

#End Region

#Region " Worker"

    'DoWork event for the worker that will load the Access tables 
    'into memory.
    Private Sub m_objWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_objWorker.DoWork

        Try


            ' The range relies on the enum order. Every specifier file type (SpecifierSpec
            ' through SpecifierStdPrelims) opens the specification, and any other type does
            ' nothing and reports success.
            Select Case m_objDocument.FileType

                Case clsQUAVOVEXDocument.FileTypes.SpecifierSpec To clsQUAVOVEXDocument.FileTypes.SpecifierStdPrelims

                    m_objDocument.OpenSpecification()

                    ' The flag is cleared after the first construction, so only the first
                    ' specification load in this control builds the dummy report.
                    If m_bCreateDummyReport Then

                        ' Only the construction matters; the report object is not kept or shown.
                        Dim objReport = New BrabeRel.arMainReport(m_objDocument.Specification, Nothing, Nothing, Nothing)

                        m_bCreateDummyReport = False

                    End If

                Case Else

            End Select

            ' Nothing means success; RunWorkerCompleted treats any non-Nothing result as an
            ' Exception.
            e.Result = Nothing

        Catch ex As Exception
            ' The exception is returned rather than rethrown so that the completed handler can
            ' show it on the UI thread.
            e.Result = ex
        End Try

    End Sub

    'RunWorkerCompleted event for reseting the UI after the
    'worker thread finishes
    Private Sub m_objWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_objWorker.RunWorkerCompleted

        ' When called off the UI thread, the handler runs itself again synchronously on the
        ' control's thread and returns; on that second pass InvokeRequired is False and the UI
        ' work runs.
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New RunWorkerCompletedDelegate(AddressOf m_objWorker_RunWorkerCompleted), sender, e)
            Catch ex As Exception

            End Try
            Exit Sub
        End If
        tsProgressBar.Visible = False
        tsProgressBar2.Visible = False
        pnlProgressBar.Visible = False

        ' Repaints the panel at once so it is hidden before a message box can block the thread.
        pnlProgressBar.Update()

        ' Publish is enabled again whether the load succeeded or failed.
        tsbPublish.Enabled = True

        If Not e.Result Is Nothing Then
            ' This cast holds because DoWork sets Result only to Nothing or to an Exception.
            Dim ex As Exception = CType(e.Result, Exception)
            MessageBox.Show("Error opening document. Error message: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when no worker exists yet, so callers can ask before any load has started.
    ''' </summary>
    Public ReadOnly Property ViewerIsBusyInBackground() As Boolean
        Get
            If m_objWorker IsNot Nothing Then
                Return m_objWorker.IsBusy
            End If

            Return False
        End Get
    End Property

#End Region

#Region " Unhandled Exception Handling"

    Private Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

    End Sub

    Private Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)

    End Sub

#End Region


#Region "Non Class View Commands"

    ''' <summary>
    ''' Updates only the m_MRU object, whereas AddItemToMRU also writes the registry list.
    ''' </summary>
    Private Sub AddToMRU(ByVal strFilePath As String)

        m_MRU.AddMRUItem(strFilePath)

    End Sub

    Private Sub GenerateStartupPage()

        Dim xDoc As New XmlDocument

        xDoc = m_MRU.getMruXml

    End Sub

    Private Function TransformXMLDom(ByVal xmlDoc As Object) As String

        Dim transform As New XslCompiledTransform

        Dim Sw As IO.TextWriter

        ' The arguments leave the XSLT document() function disabled and allow embedded script.
        Dim settings As New XsltSettings(False, True)

        Dim xDom As New XmlDocument

        transform.Load(xDom.DocumentElement, settings, Nothing)

        ' When xmlDoc is Nothing, the function returns a fixed HTML error paragraph instead of the
        ' transform output.
        If Not xmlDoc Is Nothing Then
            Sw = New IO.StringWriter
            transform.Transform(xmlDoc, Nothing, Sw)


            Return Sw.ToString
        Else
            Return "<p>Error</p>"
        End If

    End Function

#End Region


#Region "FILE MNU EVENT HANDLERS"

    ''' <summary>
    ''' The UI goes back to the startup state first (browser shown, document commands disabled,
    ''' views reset), so it has already been reset if closing the specification or workspace throws,
    ''' which is ignored.
    ''' </summary>
    Private Sub mnuFileClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click

        wbStartupPage.Visible = True

        tsbPublish.Enabled = False
        tsbArZoom.Enabled = False
        tsbArZoomOut.Enabled = False
        tsbArZoomIn.Enabled = False

        tsbOpenInBuilding.Enabled = False
        tsbOpenInCA.Enabled = False
        tsbOpenInEngineering.Enabled = False
        tsbOpenInLandscape.Enabled = False
        tsbOpenInScheduler.Enabled = False

        m_objDocumentPreviewView.DisplayWelcomePage()

        m_objDocumentSummaryView.ResetSummaryView()

        Try
            clsQUAVOVEXDocument.CloseSpecification()
            clsQUAVOVEXDocument.CloseWorkspace()
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Check For Updates"
    ''' <summary>
    ''' Runs when an online version check finishes: it writes the status into the startup page's
    ''' divUpdates element and, only for a menu-requested check, opens the info URL in the browser.
    ''' </summary>
    Private Sub m_objOnlineUpdates_GetVersionsCompleted() Handles m_objOnlineUpdates.GetVersionsCompleted

        Try

            Dim domUpdates As HtmlDocument = m_startUpManager.WBStartUp.Document

            ' The startup page or its DOM may not be loaded yet; in that case the status text is
            ' skipped, but the menu-requested launch below still runs.
            If Not domUpdates Is Nothing AndAlso Not domUpdates.DomDocument Is Nothing Then

                Dim divUpdates As HtmlElement = domUpdates.GetElementById("divUpdates")

                If Not divUpdates Is Nothing AndAlso Not divUpdates.DomElement Is Nothing Then

                    Select Case m_objOnlineUpdates.SoftwareUpdateAvailable

                        Case clsQUAVOVEXOnlineUpdates.enUpdate.Unknown
                            divUpdates.InnerText = "Update information not available"
                        Case clsQUAVOVEXOnlineUpdates.enUpdate.None
                            divUpdates.InnerText = "Your software is currently up to date."
                        Case clsQUAVOVEXOnlineUpdates.enUpdate.Available

                            Dim key As String = modGlobals.GetVolumeSerial("")

                            Dim strURL As String = String.Format("{0}?Product={1}&Version={2}&KeyString={3}", m_objOnlineUpdates.InfoURL, "PrisaNex", My.Application.Info.Version, key)

                            ' The link calls the page's LaunchUpdate script function, with the URL
                            ' as a single-quoted argument put in by Replace.
                            Dim strOpenLink As String = "<a href=""javascript:LaunchUpdate('{0}')"" class=aHelp >An update is available.</a>"

                            divUpdates.InnerHtml = strOpenLink.Replace("{0}", strURL)

                    End Select

                End If
            End If

            ' Only mnuCheckForUpdates_Click sets this flag, so automatic checks update the page
            ' text and only a requested check opens the browser.
            If m_boolCheckUpdates Then
                m_boolCheckUpdates = False
                Dim key As String = modGlobals.GetVolumeSerial("")

                Dim strURL As String = String.Format("{0}?Product={1}&Version={2}&KeyString={3}", m_objOnlineUpdates.InfoURL, "PrisaNex", My.Application.Info.Version.ToString, key)
                m_boolCheckUpdates = False
                System.Diagnostics.Process.Start(strURL)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckForUpdates.Click

        m_boolCheckUpdates = True

        ' Because m_objOnlineUpdates is handled through Handles, assigning a new instance moves
        ' GetVersionsCompleted onto it.
        m_objOnlineUpdates = New clsQUAVOVEXOnlineUpdates(True, "PrisaNex", "")

    End Sub
#End Region

    Private Sub wbStartupPage_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles wbStartupPage.PreviewKeyDown, wbInfoWebBrowser.PreviewKeyDown

        ' F1 opens help from either the startup browser or the info browser.
        If e.KeyCode = Keys.F1 Then
            ShowHelp()
        End If

    End Sub

#Region "MRU List"
    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsToolStripMenuItem.Click

        Dim objfrmOptions As New frmOptions

        objfrmOptions.ShowDialog()
        ' A form shown modally is not disposed when it closes, so it is disposed here.
        objfrmOptions.Dispose()

    End Sub
    Private Sub AddItemToMRU(ByVal strFilePath As String)

        m_MRU.AddMRUItem(strFilePath)

        'Our current max value
        Dim iMaxMRUEntries As Short

        ' If MRUTotal is missing or not numeric (for example "abc"), the limit becomes 5 and is
        ' written back, so later reads find a value.
        If Integer.TryParse(GetKeyValue(CONST_REG_MRUKEY, "MRUTotal", False), iMaxMRUEntries) = False Then
            iMaxMRUEntries = 5
            SetKeyValue(CONST_REG_MRUKEY, "MRUTotal", iMaxMRUEntries, REG_SZ)
        End If

        ' Records the path in the registry-backed list, using the limit just read.
        modGlobals.AddItemToMRU(strFilePath, iMaxMRUEntries, CONST_REG_MRUKEY)

    End Sub

    Private Function GetMRU() As ArrayList

        Dim objMRUList As New ArrayList

        Dim iMaxMRUEntries As Integer

        If Integer.TryParse(GetKeyValue(CONST_REG_MRUKEY, "MRUTotal", False), iMaxMRUEntries) = False Then
            iMaxMRUEntries = 5
            SetKeyValue(CONST_REG_MRUKEY, "MRUTotal", iMaxMRUEntries, REG_SZ)
        End If

        ' The list comes back from ReturnMRUCollection, built with the same limit and key that
        ' AddItemToMRU uses.
        objMRUList = ReturnMRUCollection(iMaxMRUEntries, CONST_REG_MRUKEY)

        Return objMRUList

    End Function

#End Region

End Class
