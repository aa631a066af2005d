Imports RALLEDOR.clsQUAVOVEXDocument
Imports BrabeRel.modPublicMethods
Imports QuadeLix
Imports Microsoft.Win32
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Runtime.InteropServices
Imports DataDynamics.ActiveReports.Viewer
Imports SpecData2

''' <summary>
''' ComVisible(True) is needed because the constructor hands this instance to
''' WebBrowser.ObjectForScripting, which refuses classes that are not visible to COM.
''' </summary>
<ComVisible(True), System.Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class clsDocumentPreviewView

    ''' <summary>
    ''' ComVisible(False) keeps this enum out of what COM sees of the class.
    ''' </summary>
    <ComVisible(False)> Enum PreviewTypes
        ActiveReports
        WebBrowser
        ZipFile
        CustomAxHost
    End Enum

    'user control reference
    Private m_objUcDocumentViewer As ucDocumentViewer

    'object references
    Private WithEvents m_objWebBrowser As WebBrowser
    Private WithEvents m_objReportViewer As Viewer
    Private WithEvents m_objZipFileViewer As WELRONOR.Perspective.ZipViewer.ZipViewer
    Private WithEvents m_objAxHost As AxHost

    'class-level variable to store the current ActiveReports zoom level
    Private m_sngZoom As Single

    'class-level variable to store the current worksection ID
    Private m_strWorksectionId As String

    'class-level variable to store the ID of the node to load upon the first time compiling the scheduler
    Private m_strSchedFirstLoadID As String

    'class-level variable to store the Specification Document currently being previewed
    Private m_objCADocument As clsQUAVOVEXDocument

    'constructor arg passed from ucDocumentViewer that will load the object references
#Region " Constructor "
    Sub New(ByVal objUcDocumentViewer As ucDocumentViewer)

        'set class-level reference to the user control object
        m_objUcDocumentViewer = objUcDocumentViewer

        'load class-level object references
        m_objWebBrowser = objUcDocumentViewer.wbInfoWebBrowser
        m_objReportViewer = objUcDocumentViewer.arvViewer
        m_objZipFileViewer = objUcDocumentViewer.zvZipViewer

        'set child containers to docked
        m_objUcDocumentViewer.pnlWebBrowser.Dock = DockStyle.Fill
        ' Docking all panels to Fill lets ToggleView switch views purely through Visible.
        m_objUcDocumentViewer.pnlActiveReportsViewer.Dock = DockStyle.Fill
        m_objUcDocumentViewer.pnlZipViewer.Dock = DockStyle.Fill
        m_objUcDocumentViewer.pnlOtherControls.Dock = DockStyle.Fill

        'set scripting object so we can fire managed code from the web browser control
        m_objWebBrowser.ObjectForScripting = Me

        'set the ActiveReports zoom level to the current zoom level in the application settings
        m_sngZoom = My.Settings.ArZoom

        'set filetypes for file extensions that can be viewed
        Dim strFileTypes As String() = {"spec", "lspec", "esspec", "prlm", _
         "lprlm", "esprlm", "prlm", "plm", _
         "stdspec", "lstdspec", "esstdspec", "stdprlm", _
         "lstdprlm", "esstdprlm", "sdl", "zip"}
        m_objZipFileViewer.ViewableFileList = strFileTypes
    End Sub
#End Region

    'function to reset the previewer back to the original view
    Public Sub ResetPreviewView(Optional ByVal bDisplayBlankPage As Boolean = True)
        ToggleView(PreviewTypes.WebBrowser)
        If bDisplayBlankPage Then
            ' Passing False switches the view but keeps the loaded page. This matters to the
            ' methods that decide what to do by testing for the welcome page URL.
            m_objWebBrowser.Navigate("about:blank")
        End If
    End Sub

    Public Sub DisplayWelcomePage()
        ToggleView(PreviewTypes.WebBrowser)

        'navigate to welcome page
        Dim objAssembly As System.Reflection.Assembly
        objAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim strFilePathName As String = MakeResource(modMakeResource.enResType.enHTMLRes, "welcome_page.htm")

        m_objWebBrowser.Navigate(strFilePathName)
    End Sub

    Public Sub NavigateToLocation(ByVal strLocation As String)
        ToggleView(PreviewTypes.WebBrowser)
        m_objWebBrowser.Navigate(strLocation)
    End Sub

    Public Sub DisplayFilePreview(ByVal strFileName As String)
        ToggleView(PreviewTypes.WebBrowser)

        ' Extensions with no registered handler are refused with a message rather than passed to
        ' the browser.
        If IsFileHandlerInstalled(System.IO.Path.GetExtension(strFileName)) Then
            m_objWebBrowser.Navigate(strFileName)
        Else
            MessageBox.Show("File not supported.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Public Sub DisplayZipFilePreview(ByVal strFileName As String)
        ToggleView(PreviewTypes.ZipFile)
        m_objZipFileViewer.LoadZip(strFileName, "")
    End Sub

    'function to toggle which view is displayed
#Region " Toggle Preview View "
    ''' <summary>
    ''' All four panels fill the same area, so only the one left visible is seen. PreviewTypeChange
    ''' is raised on every call, even when the type is unchanged.
    ''' </summary>
    Private Sub ToggleView(ByVal objPreviewType As PreviewTypes)
        With m_objUcDocumentViewer
            Select Case objPreviewType
                Case PreviewTypes.ActiveReports
                    .pnlWebBrowser.Visible = False
                    .pnlZipViewer.Visible = False
                    .pnlOtherControls.Visible = False
                    .pnlActiveReportsViewer.Visible = True
                    .pnlActiveReportsViewer.Update()
                Case PreviewTypes.WebBrowser
                    .pnlActiveReportsViewer.Visible = False
                    .pnlZipViewer.Visible = False
                    .pnlOtherControls.Visible = False
                    .pnlWebBrowser.Visible = True
                    .wbInfoWebBrowser.Invalidate()
                Case PreviewTypes.ZipFile
                    .pnlActiveReportsViewer.Visible = False
                    .pnlWebBrowser.Visible = False
                    .pnlOtherControls.Visible = False
                    .pnlZipViewer.Visible = True
                ' Any existing AxHost is removed from the panel and disposed each time this view
                ' is selected.
                Case PreviewTypes.CustomAxHost
                    .pnlActiveReportsViewer.Visible = False
                    .pnlWebBrowser.Visible = False
                    .pnlZipViewer.Visible = False
                    .pnlOtherControls.Visible = True
                    If Not m_objAxHost Is Nothing Then
                        .pnlOtherControls.Controls.Remove(m_objAxHost)
                        m_objAxHost.Dispose()
                        m_objAxHost = Nothing
                    End If
            End Select
        End With
        RaiseEvent PreviewTypeChange(objPreviewType)
    End Sub
#End Region

#Region " Worksection Preview - Specifier "
    Public Sub DisplayWorksectionPreview( _
     ByRef objDocument As clsQUAVOVEXDocument, _
     ByVal strGroupKey As String, _
     ByVal strWorksectionKey As String, _
     ByVal strWorksectionTitle As String)
        Try
            'create the print options object
            'use some default values here for the page layout and other style settings
            Dim objStyleSheet = objDocument.Specification.StyleSheet

            'convert from the 'twips' measurement used in the database to 'cm' used by the ActiveReports report
            Dim bHasGroupSeperator As Boolean = objStyleSheet.HasGroupSeperator
            Dim bShowRevisionHistory, bShowClauseAmendments, bShowHeaderFooterOnSeparatorPage As Boolean
            ' Without a group separator, revision history, clause amendments and separator-page
            ' header/footer are forced off, whatever the stylesheet says.
            If Not bHasGroupSeperator Then
                bShowRevisionHistory = False
                bShowClauseAmendments = False
                bShowHeaderFooterOnSeparatorPage = False
            Else
                bShowRevisionHistory = objStyleSheet.ShowRevisionHistory
                bShowClauseAmendments = objStyleSheet.ShowClauseAmendments
                bShowHeaderFooterOnSeparatorPage = objStyleSheet.ShowHeaderFooterOnSeparatorPage
            End If

            ' The column width is converted from twips to cm at 1440 twips per inch and 2.54 cm
            ' per inch. For example, 2880 twips gives 5.08 cm.
            Dim objPrintOptions As New BrabeRel.clsPrintOptions(True, True, False, False, _
             bHasGroupSeperator, smReportType.specCover, False, "", False, False, False, False, _
             False, bShowClauseAmendments, False, "", False, False, bShowHeaderFooterOnSeparatorPage, True, _
             "", False, objStyleSheet.CashColumnCount, 0, False, _
             objStyleSheet.CashColumnWidth / 1440 * 2.54, 0, 0, 0, 0, False, False, ExportType.PDF, bShowRevisionHistory, _
             0, False, False, Nothing)

            objPrintOptions.PreviewForPerspective = True
            objPrintOptions.DialogTitle = Application.ProductName

            Dim objItemDetails As New BrabeRel.clsItemDetails()
            objItemDetails.GroupKey = strGroupKey
            objItemDetails.SectionKey = strWorksectionKey
            objItemDetails.SectionTitle = strWorksectionTitle

            Dim objSectionsToPrint As New Collection
            objSectionsToPrint.Add(objItemDetails)

            'If the specifier Prelims then remove the "A" at the start of the group key
            'so that the test in arMainReport for printing a single worksection works
            If objDocument.FileType = clsQUAVOVEXDocument.FileTypes.SpecifierPrelims Then
                ' Only the last character is kept, so "A5" becomes "5". objItemDetails.GroupKey
                ' was already set from the untrimmed key, so the trim affects only
                ' m_strWorksectionId. An empty key throws here and is reported by the catch below.
                strGroupKey = strGroupKey.Substring(strGroupKey.Length - 1)
            End If

            'store the worksection ID for setting the page label on the navigation toolbox
            m_strWorksectionId = strGroupKey & strWorksectionKey

            'call function to generate the report
            GenerateSpecifierReport(objDocument, objPrintOptions, objSectionsToPrint)
        Catch ex As Exception
            MessageBox.Show("Error displaying worksection preview. Error message: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

#Region " Worksection Preview - Specifier "
    Public Sub DisplayGroupPreview( _
     ByRef objDocument As clsQUAVOVEXDocument, _
     ByVal strGroupKey As String)

        Dim blnExcludeGroupDisplay As Boolean
        If Not blnExcludeGroupDisplay Then
            ToggleView(PreviewTypes.WebBrowser)

            'navigate to group
            Dim objAssembly As System.Reflection.Assembly
            objAssembly = System.Reflection.Assembly.GetExecutingAssembly()

            Dim strFilePathName As String = MakeResource(modMakeResource.enResType.enHTMLRes, "spec_group_preview.htm")
            m_objWebBrowser.Navigate(strFilePathName)
            Exit Sub
        End If

        Try
            'create the print options object
            Dim objStyleSheet = objDocument.Specification.StyleSheet
            Dim objPrintOptions As BrabeRel.clsPrintOptions

            Dim objItemDetails As New BrabeRel.clsItemDetails()
            objItemDetails.GroupKey = strGroupKey

            Dim objSectionsToPrint As New Collection
            objSectionsToPrint.Add(objItemDetails)

            objPrintOptions = New BrabeRel.clsPrintOptions( _
             False, False, False, True, False, _
             smReportType.specCover, False, "", _
             False, False, False, False, _
             False, False, False, "", False, False, False, True, "", False, _
             objStyleSheet.CashColumnCount, 0, False, objStyleSheet.CashColumnWidth / 1440 * 2.54, _
             0, 0, 0, 0, _
             False, False, _
             ExportType.PDF, False, _
             0, False, False, Nothing)

            'call function to generate the report
            GenerateSpecifierReport(objDocument, objPrintOptions)
        Catch ex As Exception
            MessageBox.Show("Error displaying worksection preview. Error message: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

#Region " Worksection Preview - Scheduler "
    Public Sub DisplaySpecSchedulePreview( _
     ByRef objDocument As clsQUAVOVEXDocument, _
     ByVal strGroupKey As String, _
     ByVal strWorksectionKey As String, _
     ByVal strWorksectionTitle As String)

        Dim bHasGroupSeperator As Boolean
        Try
            bHasGroupSeperator = objDocument.Specification.StyleSheet.HasGroupSeperator
        Catch ex As Exception

        End Try

        ToggleView(PreviewTypes.WebBrowser)

        'navigate to page
        Dim objAssembly As System.Reflection.Assembly
        objAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim strFilePathName As String = MakeResource(modMakeResource.enResType.enHTMLRes, "spec_sched_preview.htm")
        m_objWebBrowser.Navigate(strFilePathName)
    End Sub
#End Region

    Public Sub DisplaySpecScheduleGroupPreview(ByVal strGroupKey As String)

        ToggleView(PreviewTypes.WebBrowser)
        'navigate to page
        Dim objAssembly As System.Reflection.Assembly
        objAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim strFilePathName As String = MakeResource(modMakeResource.enResType.enHTMLRes, "spec_sched_preview.htm")
        m_objWebBrowser.Navigate(strFilePathName)
    End Sub

#Region " Title Page Preview "
    Public Sub DisplaySpecTitlePagePreview( _
     ByRef objDocument As clsQUAVOVEXDocument, _
     ByVal strCustomTitlePagePath As String)
        Dim bUseCustomTitlePage As Boolean

        ' Any non-empty path selects the custom title page. The built-in title page is requested
        ' only when the path is empty, through the Not bUseCustomTitlePage argument.
        If strCustomTitlePagePath <> "" Then bUseCustomTitlePage = True

        Try
            'create the print options object
            'use some default values here for the page layout and other style settings
            Dim objStyleSheet = objDocument.Specification.StyleSheet
            Dim bShowHFonTitlePage As Boolean = objStyleSheet.ShowHeaderFooterOnTitlePage

            Dim objPrintOptions As New BrabeRel.clsPrintOptions( _
             False, False, False, False, False, smReportType.specCover, _
             False, "", (Not bUseCustomTitlePage), False, False, _
             False, False, False, bUseCustomTitlePage, strCustomTitlePagePath, bShowHFonTitlePage, False, False, True, _
             "", False, objStyleSheet.CashColumnCount, 0, False, objStyleSheet.CashColumnWidth / 1440 * 2.54, _
             0, 0, 0, 0, False, False, ExportType.PDF, False, _
             0, False, False, Nothing)

            ' DisplayPageNumber uses this text as the page label, giving labels such as "Title
            ' Page, page 1 of 2".
            m_strWorksectionId = "Title Page"
            'call function to generate the report
            GenerateSpecifierReport(objDocument, objPrintOptions)
        Catch ex As Exception
            MessageBox.Show("Error displaying worksection preview. Error message: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

#Region " Generate Report "
    Private Sub GenerateSpecifierReport( _
     ByVal objDocument As clsQUAVOVEXDocument, _
     ByVal objPrintOptions As BrabeRel.clsPrintOptions, _
     Optional ByVal objSectionsToPrint As Collection = Nothing)

        Dim objReport As BrabeRel.arMainReport = Nothing

        Try
            'get the page layout of the specification
            Dim objPageLayout = objDocument.Specification.PageLayout

            objPrintOptions.PreviewForPerspective = True
            objPrintOptions.DialogTitle = Application.ProductName

            ' Margins and indent always come from the specification's page layout and overwrite
            ' whatever the options object held.
            With objPageLayout
                objPrintOptions.LeftMargin = .LeftMargin
                objPrintOptions.RightMargin = .RightMargin
                objPrintOptions.TopMargin = .TopMargin
                objPrintOptions.BottomMargin = .BottomMargin
                objPrintOptions.Indent = .Indent
            End With

            'if objSectionsToPrint is nothing then report on all items
            'else only report on the objSectionsToPrint collection
            If objSectionsToPrint Is Nothing Then objSectionsToPrint = New Collection

            'set the Perspective 'Product' property
            Select Case objDocument.Product
                Case ProductTypes.Building
                    objPrintOptions.PerspectiveEmulateProduct = MelreRix.modPublicValues.ProductType.enTypeBuilding
                Case ProductTypes.EngineeringServices
                    objPrintOptions.PerspectiveEmulateProduct = MelreRix.modPublicValues.ProductType.enTypeEngineeringServices
                Case ProductTypes.Landscape
                    objPrintOptions.PerspectiveEmulateProduct = MelreRix.modPublicValues.ProductType.enTypeLandscape
            End Select

            'create the report
            objReport = New BrabeRel.arMainReport(objDocument.Specification, objSectionsToPrint, Nothing, objPrintOptions)

            'set the license key
            objReport.SetLicense(modGlobals.GetArWebKey)

            ' Run has to complete, with the license already set, before the generated Document is
            ' handed to the viewer.
            objReport.Run()

            'reload Viewer object with generated pages
            m_objReportViewer.Document = objReport.Document
            ' The zoom is reapplied to every new document so the saved setting, including -1 and
            ' -2, carries across previews.
            m_objReportViewer.ReportViewer.Zoom = m_sngZoom

            'load ActiveReports Viewer control
            ToggleView(PreviewTypes.ActiveReports)

            'fire an event to notify the parent that the document has complete
            RaiseEvent ActiveReportsDocumentComplete()

        Catch ex As Exception
            ' Failures are reported here and never reach the callers' catch blocks. When Run
            ' fails, the viewer keeps its previous document and the panel is not switched.
            MessageBox.Show("Error displaying worksection preview. Error message: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

#Region " Perform Text Search "
    Public Sub JumpToBookmark(ByVal objNodeTag As clsNodeTag)
        Dim compare As CompareInfo = CultureInfo.InvariantCulture.CompareInfo

        If Not objNodeTag Is Nothing Then
            If Not objNodeTag.AdditionalInfo Is Nothing Then
                For Each objBookMark As DataDynamics.ActiveReports.Document.Bookmark In m_objReportViewer.Document.Bookmarks
                    ' The comparison is case-insensitive and culture-invariant, and the first
                    ' matching bookmark wins. AdditionalInfo must hold a String or DirectCast
                    ' throws InvalidCastException, which this method does not catch.
                    If compare.Compare(objBookMark.Label, DirectCast(objNodeTag.AdditionalInfo, String), CompareOptions.IgnoreCase) = 0 Then
                        ' A new bookmark is built so the offset adjustment below does not touch
                        ' the document's own bookmark.
                        Dim objUseBookMark As New DataDynamics.ActiveReports.Document.Bookmark
                        objUseBookMark.Label = objBookMark.Label
                        objUseBookMark.PageNumber = objBookMark.PageNumber

                        'don't know why but the bookmarks are not jumping to the correct location
                        'at zoom values < 100%, at values > 100% it works correctly
                        If m_sngZoom > 1 Then
                            objUseBookMark.Offset = Math.Round(objBookMark.Offset, 4)
                        Else
                            objUseBookMark.Offset = Math.Round(objBookMark.Offset - 0.7875, 4)
                        End If


                        m_objReportViewer.ReportViewer.MoveToBookmark(objUseBookMark)
                        UpdateReportNavigationControls()
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub
#End Region

    Public Sub DisplaySchedulerPreview(ByVal objDocument As clsQUAVOVEXDocument, ByVal objNodeTag As clsNodeTag)
        ToggleView(PreviewTypes.WebBrowser)

        Dim objAssembly As System.Reflection.Assembly
        objAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        ' HTML is generated only while the welcome page is loaded. Later calls reuse the current
        ' page and just scroll to the node.
        If m_objWebBrowser.Url.ToString.EndsWith("welcome_page.htm") Then
            'create instance of scheduler preview helper class
            Dim objPreviewHelper As New clsQUAVOVEXSchedulerPreviewHelper(objDocument, objNodeTag)

            ''bind object to document stream of browser control and generate HTML
            m_objWebBrowser.DocumentStream = objPreviewHelper.GeneratePreviewHTML

            ' This assumes the node has an "ID" attribute. The prelims variant below checks for
            ' its "key" first.
            m_strSchedFirstLoadID = objNodeTag.XmlAttributes.Item("ID").ToString
        End If

        Dim objHtmlDoc As HtmlDocument = m_objWebBrowser.Document

        If Not objHtmlDoc Is Nothing AndAlso Not objHtmlDoc.DomDocument Is Nothing Then
            Dim objHtmlElement As HtmlElement = objHtmlDoc.GetElementById( _
             objNodeTag.XmlAttributes.Item("ID").ToString)

            If Not objHtmlElement Is Nothing AndAlso Not objHtmlElement.DomElement Is Nothing Then
                objHtmlElement.ScrollIntoView(True)
            End If
        End If

    End Sub

    Public Sub DisplaySchedulerPrelimsPreview(ByVal objDocument As clsQUAVOVEXDocument, ByVal objNodeTag As clsNodeTag)
        ToggleView(PreviewTypes.WebBrowser)

        Dim objAssembly As System.Reflection.Assembly
        objAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        If m_objWebBrowser.Url.ToString.EndsWith("welcome_page.htm") Then
            'create instance of scheduler preview helper class
            Dim objPreviewHelper As New clsQUAVOVEXSchedulerPreviewHelper(objDocument, objNodeTag)

            ''bind object to document stream of browser control and generate HTML
            m_objWebBrowser.DocumentStream = objPreviewHelper.GeneratePreviewHTML

            If objNodeTag.XmlAttributes.ContainsKey("key") Then m_strSchedFirstLoadID = objNodeTag.XmlAttributes.Item("key").ToString
        End If

        Dim objHtmlDoc As HtmlDocument = m_objWebBrowser.Document

        If Not objHtmlDoc Is Nothing AndAlso Not objHtmlDoc.DomDocument Is Nothing Then
            If objNodeTag.XmlAttributes.ContainsKey("key") Then
                Dim objHtmlElement As HtmlElement = objHtmlDoc.GetElementById( _
                 objNodeTag.XmlAttributes.Item("key").ToString)

                If Not objHtmlElement Is Nothing AndAlso Not objHtmlElement.DomElement Is Nothing Then
                    objHtmlElement.ScrollIntoView(True)
                End If
            ElseIf objNodeTag.XmlAttributes.Count = 1 Then
                objHtmlDoc.Body.FirstChild.ScrollIntoView(True)
            End If
        End If

    End Sub

    Public Sub DisplayContractAdministratorJobData(ByVal objDocument As clsQUAVOVEXDocument, ByVal objNodeTag As clsNodeTag)
        ' The job-data page is generated only while the welcome page is showing. Otherwise the
        ' loaded page is reused and only scrolled, and m_objCADocument keeps its earlier value.
        If m_objWebBrowser.Url.ToString.EndsWith("welcome_page.htm") Then
            'store current Spec document for later use
            m_objCADocument = objDocument

            'get xml for job data screen
            Dim objXmlDoc = objDocument.GetSummaryXml()
            If Not objXmlDoc Is Nothing Then
                Dim objAssembly As System.Reflection.Assembly
                objAssembly = System.Reflection.Assembly.GetExecutingAssembly()

                'set the image path
                Dim strImagePath As String = MakeResource(modMakeResource.enResType.enImages, "")

                ' These attributes are set on the root element before the transform, so the output
                ' can refer to the resource paths.
                objXmlDoc.DocumentElement.SetAttribute("ImagePath", strImagePath)

                'seems that javascript escapes backslashes so need to double up on backslashes to
                'escape to JS code
                strImagePath = MakeResource(modMakeResource.enResType.enImages, "")
                ' Every backslash is doubled for use inside script strings. For example, C:\img\
                ' becomes C:\\img\\.
                objXmlDoc.DocumentElement.SetAttribute("JSImagePath", strImagePath.Replace("\", "\\"))

                'set the path of the CA's files folder
                strImagePath = MakeResource(modMakeResource.enResType.enPubFiles, "")

                objXmlDoc.DocumentElement.SetAttribute("FilePath", strImagePath)

                Dim objXslTransform As New XslCompiledTransform()

                'load the xsl transform
                objXslTransform.Load(XmlReader.Create(New System.IO.StringReader(My.Resources.JobData)))

                'create stream to store the results
                Dim objStream As New IO.MemoryStream()
                'create a writer object around the stream
                Dim objWriter As New IO.StreamWriter(objStream, System.Text.Encoding.Default)

                'do the xslt transform - the job data screen
                objXslTransform.Transform(objXmlDoc, Nothing, objWriter)
                ' StreamWriter buffers its output, so it must be flushed before the seek or part
                ' of the page would be missing from the stream.
                objWriter.Flush()
                ' The browser reads DocumentStream from the current position. The stream must be
                ' rewound to 0 or the page loads empty.
                objStream.Seek(0, IO.SeekOrigin.Begin)
                m_objWebBrowser.DocumentStream = objStream

            End If

            ' Setting DocumentStream loads the page asynchronously, so the target ID is kept for
            ' DocumentCompleted to scroll to once the new page exists.
            m_strSchedFirstLoadID = CStr(objNodeTag.AdditionalInfo)
        End If

        Dim objHtmlDoc As HtmlDocument = m_objWebBrowser.Document

        ' In Visual Basic a Nothing AdditionalInfo compares equal to "", so a node without extra
        ' info skips the scroll.
        If Not objHtmlDoc Is Nothing AndAlso Not objHtmlDoc.DomDocument Is Nothing AndAlso objNodeTag.AdditionalInfo <> "" Then
            Dim objHtmlElement As HtmlElement = objHtmlDoc.GetElementById( _
             CStr(objNodeTag.AdditionalInfo))

            If Not objHtmlElement Is Nothing AndAlso Not objHtmlElement.DomElement Is Nothing Then
                objHtmlElement.ScrollIntoView(True)
            End If
        End If

    End Sub

    Private Sub m_objAxHost_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_objAxHost.Resize
        If Not m_objAxHost Is Nothing Then
            m_objAxHost.Invalidate(True)
        End If
    End Sub

    ''' <summary>
    ''' GetExtension includes the leading dot, such as ".pdf", which matches the key names under
    ''' HKEY_CLASSES_ROOT. A missing key makes OpenSubKey return Nothing, and the resulting
    ''' exception returns False. An empty default value falls through to the Visual Basic default of
    ''' False.
    ''' </summary>
    Private Function IsFileHandlerInstalled(ByVal strFileExtension As String) As Boolean
        Try
            Using objRegistryKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(strFileExtension, False)
                Dim strRegistryValue As String = CStr(objRegistryKey.GetValue(""))
                If Not String.IsNullOrEmpty(strRegistryValue) Then
                    Return True
                End If
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub m_objReportViewer_ZoomChanged(ByVal sender As Object, ByVal e As DataDynamics.ActiveReports.Viewer.ZoomChangedEventArgs) Handles m_objReportViewer.ZoomChanged
        RaiseEvent ActiveReportsZoomChanged(ReportViewZoom)
    End Sub

#Region " ActiveReports Control Exposure "

    ''' <summary>
    ''' -1 and -2 are sentinels for "Page Width" and "Whole Page". For any other value the text
    ''' comes from the viewer's current zoom rather than m_sngZoom, so 1.25 reads "125%". Any
    ''' exception gives "100%".
    ''' </summary>
    Public Property ReportViewZoom() As String
        Get
            Try
                Select Case m_sngZoom
                    Case -1
                        'page width
                        Return "Page Width"
                    Case -2
                        'whole page
                        Return "Whole Page"
                    Case Else
                        Return Convert.ToString(m_objReportViewer.ReportViewer.Zoom * 100) & "%"
                End Select
            Catch ex As Exception
                Return "100%"
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                Select Case value
                    Case "Page Width"
                        m_sngZoom = -1
                        m_objReportViewer.ReportViewer.Zoom = -1
                    Case "Whole Page"
                        m_sngZoom = -2
                        m_objReportViewer.ReportViewer.Zoom = -2
                    Case Else
                        ' Text such as "75 %" becomes 0.75. Unparseable text throws, and the empty
                        ' catch leaves both the zoom and the saved setting unchanged.
                        Dim sngZoom As Single = CSng(0.01 * Convert.ToSingle(value.Replace("%", "").Trim))
                        m_sngZoom = sngZoom
                        m_objReportViewer.ReportViewer.Zoom = sngZoom
                End Select

                'store zoom for subsequent use
                If My.Settings.ArZoom <> m_sngZoom Then
                    My.Settings.ArZoom = m_sngZoom
                    My.Settings.Save()
                End If
            Catch ex As Exception

            End Try

        End Set
    End Property

    Public ReadOnly Property CanMoveToPreviousPage() As Boolean
        Get
            'If more than one page and not on first page then can move to previous page
            If m_objReportViewer.ReportViewer.CurrentPage > 1 AndAlso m_objReportViewer.Document.Pages.Count > 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' This returns False on the last page, which also covers a one-page document.
    ''' </summary>
    Public ReadOnly Property CanMoveToNextPage() As Boolean
        Get
            'If more than one page and not on last page then can move to next page
            If m_objReportViewer.ReportViewer.CurrentPage < m_objReportViewer.Document.Pages.Count Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub MoveToFirstPage()
        If CanMoveToPreviousPage Then
            m_objReportViewer.ReportViewer.CurrentPage = 1
            UpdateReportNavigationControls()
        End If
    End Sub

    Public Sub MoveToPreviousPage()
        If CanMoveToPreviousPage Then
            m_objReportViewer.ReportViewer.CurrentPage -= 1
            UpdateReportNavigationControls()
        End If
    End Sub

    Public Sub MoveToNextPage()
        If CanMoveToNextPage Then
            m_objReportViewer.ReportViewer.CurrentPage += 1
            UpdateReportNavigationControls()
        End If
    End Sub

    Public Sub MoveToLastPage()
        If CanMoveToNextPage Then
            ' Pages are numbered from 1, so the last page is Pages.Count.
            m_objReportViewer.ReportViewer.CurrentPage = m_objReportViewer.Document.Pages.Count
            UpdateReportNavigationControls()
        End If
    End Sub

    ''' <summary>
    ''' Call this after every page change so the label and the four navigation buttons match the
    ''' current page.
    ''' </summary>
    Public Sub UpdateReportNavigationControls()
        DisplayPageNumber()
        'enable next/last page links
        If CanMoveToNextPage Then
            m_objUcDocumentViewer.nbsbLastPage.Enabled = True
            m_objUcDocumentViewer.nbsbNextPage.Enabled = True
        Else
            m_objUcDocumentViewer.nbsbLastPage.Enabled = False
            m_objUcDocumentViewer.nbsbNextPage.Enabled = False
        End If
        'enable previous/first page links
        If CanMoveToPreviousPage Then
            m_objUcDocumentViewer.nbsbFirstPage.Enabled = True
            m_objUcDocumentViewer.nbsbPreviousPage.Enabled = True
        Else
            m_objUcDocumentViewer.nbsbFirstPage.Enabled = False
            m_objUcDocumentViewer.nbsbPreviousPage.Enabled = False
        End If
    End Sub

    Private Sub DisplayPageNumber()
        'check to see if document has been generated
        If Not m_objReportViewer.Document Is Nothing Then
            Dim strPageText As String
            If m_strWorksectionId <> "" Then
                ' This gives, for example, "B10, page 3 of 12", or "Page 3 of 12" when no
                ' worksection ID is set.
                strPageText = String.Format("{0}, page {1} of {2}", m_strWorksectionId, m_objReportViewer.ReportViewer.CurrentPage.ToString, m_objReportViewer.Document.Pages.Count.ToString)
            Else
                strPageText = String.Format("Page {0} of {1}", m_objReportViewer.ReportViewer.CurrentPage.ToString, m_objReportViewer.Document.Pages.Count.ToString)
            End If
            m_objUcDocumentViewer.txtPageNum.Text = strPageText
        End If
    End Sub

    ' Event that modifies the src attribute of IMG tags in the HTML to point to resource files 
    ' that are in the assembly and not the file system.
    Private Sub m_objWebBrowser_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles m_objWebBrowser.DocumentCompleted
        ' DocumentCompleted also fires for frames. Checking for ReadyState Complete limits this
        ' work to the fully loaded document.
        If Not m_objWebBrowser.Document Is Nothing AndAlso m_objWebBrowser.ReadyState = WebBrowserReadyState.Complete Then
            Dim strPath As String = MakeResource(modMakeResource.enResType.enHTMLImages, "dialog-help.gif")

            ' Only pages containing an element with id "QUAVOVEXSpecialPage" are rewritten, and
            ' then every IMG on the page gets the same help image.
            If Not m_objWebBrowser.Document.GetElementById("QUAVOVEXSpecialPage") Is Nothing Then
                Dim HtmlElement As System.Windows.Forms.HtmlElement
                For Each HtmlElement In m_objWebBrowser.Document.GetElementsByTagName("IMG")
                    HtmlElement.DomElement.src = strPath
                Next
            End If

            If m_strSchedFirstLoadID <> "" Then
                Dim objHtmlDoc As HtmlDocument = m_objWebBrowser.Document
                If Not objHtmlDoc Is Nothing AndAlso Not objHtmlDoc.DomDocument Is Nothing Then
                    Dim objHtmlElement As HtmlElement = objHtmlDoc.GetElementById( _
                     m_strSchedFirstLoadID)

                    If Not objHtmlElement Is Nothing AndAlso Not objHtmlElement.DomElement Is Nothing Then
                        objHtmlElement.ScrollIntoView(True)
                    End If
                End If
                ' The ID is cleared after one use so that later navigations do not scroll to a
                ' stale node.
                m_strSchedFirstLoadID = ""
            End If
        End If
    End Sub

    ' Event that launches the product application (or its web site) when the page title carries a ":CA: " request.
    Private Sub m_objWebBrowser_DocumentTitleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_objWebBrowser.DocumentTitleChanged

        Dim strDocTitle As String = m_objWebBrowser.DocumentTitle

        ' A launch request arrives as a page title beginning with ":CA: "; every other title
        ' change is ignored here.
        If strDocTitle.StartsWith(":CA: ") Then
            'e.g. ":CA: ACME(v 11.55000)^New^may 8 2008^12 15 25"
            ' the deliminator was changed from a space to "^" because the Job URL field could have
            ' a space in it which would break the json parsing
            Dim strTitle As String = strDocTitle.Replace(":CA: ", "")
            Dim strParam As String = ""

            Dim arrDocTitleParams As String() = strTitle.Split("^"c)

            ' Only two or three "^"-separated fields are recognised. Any other count launches the
            ' application with an empty parameter string.
            If arrDocTitleParams.Length = 3 Then
                ' The middle field's spaces become "^" so the job reference reaches the product
                ' application as one space-delimited argument. For example, the title ":CA: X^Job
                ' 1^Y" gives "X Job^1 Y".
                Dim JobReferenceText As String = arrDocTitleParams(1).Replace(" ", "^")

                strParam = arrDocTitleParams(0) & " " & JobReferenceText & " " & arrDocTitleParams(2)
            ElseIf arrDocTitleParams.Length = 2 Then
                strParam = arrDocTitleParams(0) & " " & arrDocTitleParams(1)
            End If

            ' m_objCADocument is assigned only in DisplayContractAdministratorJobData, and only
            ' while the welcome page is showing. The product launched is therefore the one of the
            ' document stored there.
            Dim strAppExe As String = modGlobals.GetProductExePath(m_objCADocument.Product)
            If strAppExe <> "" Then
                modGlobals.LaunchExternalApp(strAppExe, strParam, False)
            Else
                modGlobals.LaunchProductWebSite(m_objCADocument.Product)
            End If
        End If
    End Sub

    Public Sub ShowHelp(ByVal strUrl As String)
        ' strUrl names a topic inside the help file returned for enHelpPath.
        Help.ShowHelp(Me.m_objWebBrowser, MakeResource(modMakeResource.enResType.enHelpPath, ""), HelpNavigator.Topic, strUrl)
    End Sub

#End Region

#Region " ZipFile "
    Private Sub m_objZipFileViewer_ViewFile(ByVal fileName As System.String) Handles m_objZipFileViewer.ViewFile
        RaiseEvent ViewFileFromZipArchive(fileName)
    End Sub
#End Region

#Region " Events "
    'event raised when the ActiveReports viewer has finished generating a preview (or print)
    Friend Event ActiveReportsDocumentComplete()

    'event raised when the ActiveReports viewer has its zoom level changed
    Friend Event ActiveReportsZoomChanged(ByVal strZoomLevel As String)

    'event raised when the preview type has changed
    Friend Event PreviewTypeChange(ByVal objPreviewType As PreviewTypes)

    'event raised when the user selects view from the zip file viewer
    Friend Event ViewFileFromZipArchive(ByVal strFileName As String)

    'event raised from clsJobSection object that notifies the parent form to close the application
    Friend Event CostTrackingCloseApplication()

#End Region

End Class
