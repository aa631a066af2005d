' Runs a cost-tracking spreadsheet inside a WebBrowser that holds a three-frame page, and keeps
' its HTML in step with a CostTrackingSpreadSheet model. Init or InitFromObject loads the model
' and opens the outer frameset. The DocumentCompleted handler then loads the top, main and bottom
' frames, and a timer polls until all three are ready. At that point it builds the SpreadSheetTop,
' SpreadSheetMain and SpreadSheetBottom views and renders the main table from the model's XML
' through XSLT. Script in the pages calls the public OFS_ methods: the focus, change and blur
' handlers check input, write it into the model and refresh totals, while the dialog handlers
' change the model's structure and re-render everything. The dirty flag, the selected-item fields
' and the exceed-warning flag are shared across these calls, and events tell the host window which
' menu and save items to enable.
Option Explicit On

Imports System.Windows.Forms
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports QuadeLix
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Text

''' <summary>
''' Main object for interactions with the spreadsheet functionality
''' </summary>
''' <remarks></remarks>
<ComVisible(True), _
PermissionSetAttribute(SecurityAction.Demand, Name:="FullTrust")> _
Public Class SpreadSheetManager
#Region "Private Members"

    '
    '   Members to track loading
    '
    Private m_boolOuterFramesetComplete As Boolean = False
    ''' <summary>
    ''' The outer and inner frameset flags split loading into two stages. The DocumentCompleted
    ''' handler only acts while the outer flag is False, and the timer tick only builds the views
    ''' while the inner flag is False. Init and InitFromObject reset both flags so the sequence runs
    ''' again for each schedule.
    ''' </summary>
    Private m_boolInnerFramesetComplete As Boolean = False

    '
    '   Members for various spreadsheet related html elements
    '
    Private WithEvents m_wbSpreadSheet As WebBrowser
    ''' <summary>
    ''' The outer frameset document. The frames named fraTop, fraMain and fraBottom are reached
    ''' through its Window.Frames collection.
    ''' </summary>
    Private m_objDocument As HtmlDocument
    ''' <summary>
    ''' The three view wrappers are only created in the timer tick once every frame has loaded.
    ''' Until then they are Nothing, so every method that uses them depends on loading having
    ''' finished.
    ''' </summary>
    Private m_SSViewTop As SpreadSheetTop
    Private m_SSViewMain As SpreadSheetMain
    Private m_SSViewBottom As SpreadSheetBottom
    '
    '   The schedule object 
    '
    Private m_objSchedule As CostTrackingSpreadSheet

    '
    '   Other misc members
    '
    Private m_strSpreadSheetFileName As String
    Private m_strSpreadSheetTitle As String
    ''' <summary>
    ''' Text last reported as selected by page script through OFS_TextSelected. CutText, CopyText
    ''' and PasteText read it.
    ''' </summary>
    Private m_strSelectedText As String
    ''' <summary>
    ''' HTML id of the input box that last had focus, for example "05_2" or "var_3_2_cost". Cut and
    ''' paste use it to find the box, and the focus handlers compare against it so SelectedItem only
    ''' runs when focus moves to a different box.
    ''' </summary>
    Private m_strSelectedItemHTMLId As String = ""
    ''' <summary>
    ''' Model key of the selected item, such as "05" for box "05_2" or "3" for "var_3_2". The blur
    ''' handlers clear it to "". RemoveItem falls back to it, together with the type stored
    ''' alongside it, when no id is passed in.
    ''' </summary>
    Private m_strSelectedItemId As String = ""
    Private m_enmSelectedItemType As SchedulerPriceableItemType
    Private m_enumRunMode As CTRunMode
    Private m_objParentWindow As IWin32Window
    ''' <summary>
    ''' Set by every edit path and cleared by Init, InitFromObject and SaveOpenSpreadSheetToDisk.
    ''' CloseSpreadSheet only asks about saving when it is True.
    ''' </summary>
    Private m_boolIsDirty As Boolean = False
    ''' <summary>
    ''' The removal prompt is built as the start text, then the trimmed period title, then one of
    ''' the two endings. So the prompt reads "...the progress period 'Month 2'?" followed by a
    ''' second line that depends on which period is being removed.
    ''' </summary>
    Private Const REMOVE_PP_MESSAGE_START As String = "Are you sure you want to delete the progress period '"
    Private Const REMOVE_PP_MESSAGE As String = "'?" & vbNewLine & "All costs entered for this period will be deleted."
    Private Const REMOVE_FINAL_PP_MESSAGE As String = "'?" & vbNewLine & "All costs entered for this period and all instruction items/additional payments will be deleted."

#End Region

#Region "Methods"
    ''' <summary>
    ''' initializer
    ''' </summary>
    Friend Sub New(objWB As WebBrowser)
        ' The timer starts disabled. The DocumentCompleted handler enables it at a 100 ms interval
        ' once the outer frameset has loaded, and the tick disables it again when all three frames
        ' are ready. It is a Windows Forms timer, so the ticks run on the UI thread alongside the
        ' browser events.
        m_tmrStartUp = New Timer
        m_tmrStartUp.Enabled = False
        m_wbSpreadSheet = objWB
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' access to the original scheduler file location
    ''' </summary>
    ''' <value></value>
    ''' <returns>the schedulers location if available as a string, nothing if not</returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property OriginalScheduleLocation() As String
        Get
            Dim strReturn As String
            ' Before Init or InitFromObject has set a model, this and the next two properties
            ' return Nothing, and isSpecifierSpreadSheet returns False.
            If Not m_objSchedule Is Nothing Then
                strReturn = m_objSchedule.OriginalSchedulerFileLocation
            Else
                strReturn = Nothing
            End If
            Return strReturn
        End Get
    End Property
    ''' <summary>
    ''' Returns the spreadsheet name
    ''' </summary>
    ''' <value></value>
    ''' <returns>A string representing the spreadsheet name</returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property SpreadSheetName() As String
        Get
            Dim strReturn As String
            If Not m_objSchedule Is Nothing Then
                strReturn = m_objSchedule.Title
            Else
                strReturn = Nothing
            End If
            Return strReturn
        End Get
    End Property
    ''' <summary>
    ''' Access to the spreadsheet File location
    ''' </summary>
    ''' <value></value>
    ''' <returns>A string representing the file location</returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property SpreadSheetLocation() As String
        Get
            Dim strReturn As String
            ' Init sets FileName to the path it loaded from. After InitFromObject the value is
            ' whatever the supplied model already held.
            If Not m_objSchedule Is Nothing Then
                strReturn = m_objSchedule.FileName
            Else
                strReturn = Nothing
            End If
            Return strReturn
        End Get
    End Property
    ''' <summary>
    ''' access to the application run mode
    ''' </summary>
    ''' <value>the CTRunMode</value>
    ''' <remarks></remarks>
    Friend Property RunMode() As CTRunMode
        Get
            Return m_enumRunMode
        End Get
        Set(value As CTRunMode)
            m_enumRunMode = value
        End Set
    End Property

    ''' <summary>
    ''' access to the parent window
    ''' </summary>
    ''' <value>A window handle</value>
    ''' <returns>A window handle</returns>
    ''' <remarks></remarks>
    Public Property ParentWindow() As IWin32Window
        Get
            Return m_objParentWindow
        End Get
        Set(ByVal value As IWin32Window)
            m_objParentWindow = value
        End Set
    End Property

    ''' <summary>
    ''' access to the identifier for specifier spreadsheets
    ''' </summary>
    Public ReadOnly Property isSpecifierSpreadSheet() As Boolean
        Get
            Dim value As Boolean
            If Not m_objSchedule Is Nothing Then
                value = m_objSchedule.isSpecifierSpreadSheet
            Else
                value = False
            End If
            Return value
        End Get
    End Property

#End Region

#Region "WebBrowser Event handlers"

    ''' <summary>
    ''' Event handler for each completing frame
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">eventargs</param>
    ''' <remarks></remarks>
    Private Sub m_wbSpreadSheet_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles m_wbSpreadSheet.DocumentCompleted

        'Check to see if this is the outer frame.
        If Not m_boolOuterFramesetComplete Then

            ' This reads the model, so the handler depends on Init or InitFromObject having set
            ' m_objSchedule before the outer page finishes loading.
            Dim title As String = m_objSchedule.Title
            'if the frame set is loaded then
            'create the new child browser window
            Dim wb As WebBrowser = m_wbSpreadSheet
            ' DocumentCompleted can fire several times during one load, including once per frame.
            ' Checking the readyState of the whole outer document waits until the frameset itself
            ' is complete.
            If Not wb.Document Is Nothing AndAlso Not wb.Document.DomDocument Is Nothing AndAlso wb.Document.DomDocument.readyState.ToLower = "complete" Then
                ' The flag is set straight away so that later DocumentCompleted events, raised as
                ' the inner frames finish, do nothing. The next statement hands this object to the
                ' page as ObjectForScripting, which is how page script reaches the public OFS_
                ' methods through window.external. That needs the ComVisible attribute on the
                ' class.
                m_boolOuterFramesetComplete = True
                'Create the model body object.
                m_wbSpreadSheet.ObjectForScripting = Me
                m_objDocument = m_wbSpreadSheet.Document

                Dim collFrames As HtmlWindowCollection
                ' The frameset page must define frames with exactly the names fraTop, fraMain and
                ' fraBottom, because they are looked up by name here and again in the timer tick.
                collFrames = m_objDocument.Window.Frames

                ' The three frames load independently and finish in any order. No single event
                ' reports that all three are done, so readiness is polled by the timer.
                collFrames("fraTop").Navigate(MakeResource(enResType.enrtHTML, "NBSCT_SpreadSheetTop.htm"))

                'load the main spreadsheet
                collFrames("fraMain").Navigate(MakeResource(enResType.enrtHTML, "NBSCT_SpreadSheetMain.htm"))

                collFrames("fraBottom").Navigate(MakeResource(enResType.enrtHTML, "NBSCT_SpreadSheetBottom.htm"))

                ' Every 100 ms the tick checks all three frame documents. It keeps ticking until
                ' the build succeeds or Init resets the state.
                m_tmrStartUp.Interval = 100
                m_tmrStartUp.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' timer tick
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_tmrStartUp_Tick(sender As Object, e As EventArgs) Handles m_tmrStartUp.Tick
        Dim boolTopLoaded As Boolean
        Dim boolMainLoaded As Boolean
        Dim boolBottomLoaded As Boolean
        ' The guard stops the view build from running twice if a tick is already queued when the
        ' flag is set.
        If Not m_boolInnerFramesetComplete Then

            ' Any exception is caught and discarded. Before the frames are ready, this only means
            ' the next tick tries again.
            Try
                Dim collFrames As HtmlWindowCollection
                collFrames = m_objDocument.Window.Frames
                Dim wDocumentTop As HtmlDocument = collFrames("fraTop").Document
                Dim wDocumentMain As HtmlDocument = collFrames("fraMain").Document
                Dim wDocumentBottom As HtmlDocument = collFrames("fraBottom").Document
                'If the child WebBrowser is loaded, open the web doc.
                If Not wDocumentTop Is Nothing AndAlso Not wDocumentTop.DomDocument Is Nothing AndAlso wDocumentTop.DomDocument.readyState.ToLower = "complete" Then
                    boolTopLoaded = True
                End If
                If Not wDocumentMain Is Nothing AndAlso Not wDocumentMain.DomDocument Is Nothing AndAlso wDocumentMain.DomDocument.readyState.ToLower = "complete" Then
                    boolMainLoaded = True
                End If
                If Not wDocumentBottom Is Nothing AndAlso Not wDocumentBottom.DomDocument Is Nothing AndAlso wDocumentBottom.DomDocument.readyState.ToLower = "complete" Then
                    boolBottomLoaded = True
                End If
                If boolTopLoaded And boolMainLoaded And boolBottomLoaded Then
                    ' Polling stops and the inner flag is set before the build steps below, so the
                    ' build runs at most once per load even if a later step throws.
                    m_tmrStartUp.Enabled = False
                    m_boolInnerFramesetComplete = True
                    ' Only the first link element in each frame is rewritten. Its existing href is
                    ' passed back through MakeResource as an HTML resource, so the stylesheet is
                    ' requested the same way as the frame pages themselves.
                    Dim htmlElement As HtmlElement = wDocumentBottom.GetElementsByTagName("link").Item(0)
                    If Not htmlElement Is Nothing AndAlso Not htmlElement.DomElement Is Nothing Then
                        Dim strAttribute As String = htmlElement.GetAttribute("href")
                        '--Set link CSS element--
                        htmlElement.SetAttribute("href", MakeResource(enResType.enrtHTML, strAttribute))
                    End If

                    htmlElement = wDocumentMain.GetElementsByTagName("link").Item(0)
                    If Not htmlElement Is Nothing AndAlso Not htmlElement.DomElement Is Nothing Then
                        Dim strAttribute As String = htmlElement.GetAttribute("href")
                        '--Set link CSS element--
                        htmlElement.SetAttribute("href", MakeResource(enResType.enrtHTML, strAttribute))
                    End If

                    htmlElement = wDocumentTop.GetElementsByTagName("link").Item(0)
                    If Not htmlElement Is Nothing AndAlso Not htmlElement.DomElement Is Nothing Then
                        Dim strAttribute As String = htmlElement.GetAttribute("href")
                        '--Set link CSS element--
                        htmlElement.SetAttribute("href", MakeResource(enResType.enrtHTML, strAttribute))
                    End If
                    'do the images in the bottombar
                    For Each imageElement As HtmlElement In wDocumentBottom.GetElementsByTagName("img")
                        If Not imageElement Is Nothing AndAlso Not imageElement.DomElement Is Nothing Then
                            Dim strAttribute As String = imageElement.GetAttribute("src")
                            strAttribute = strAttribute.Replace("nbso://file/", "")

                            strAttribute = My.Computer.FileSystem.GetName(strAttribute)
                            imageElement.SetAttribute("src", MakeResource(enResType.enrtDataWithPath, strAttribute))
                        End If
                    Next
                    'do the images in the topbar
                    For Each imageElement As HtmlElement In wDocumentTop.GetElementsByTagName("img")
                        ' The same image rewrite as for the bottom frame, applied to the top
                        ' frame.
                        If Not imageElement Is Nothing AndAlso Not imageElement.DomElement Is Nothing Then
                            Dim strAttribute As String = imageElement.GetAttribute("src")
                            strAttribute = strAttribute.Replace("nbso://file/", "")

                            strAttribute = My.Computer.FileSystem.GetName(strAttribute)
                            imageElement.SetAttribute("src", MakeResource(enResType.enrtDataWithPath, strAttribute))
                        End If
                    Next
                    '
                    'This is a load of old shit
                    '
                    Dim xmlDoc As XmlDocument = m_objSchedule.ReturnXML
                    ' The top panel title is read from the XML root's title attribute, not from
                    ' the model's Title property. The same root then receives the extra attributes
                    ' that the transform reads.
                    Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
                    '
                    'top
                    m_SSViewTop = New SpreadSheetTop
                    ' The top view is told whether any progress period exists yet. That decides
                    ' whether it shows contract or progress headings.
                    Dim hasPPs As Boolean = False
                    If m_objSchedule.ProgressPeriods.Count > 0 Then
                        hasPPs = True
                    End If
                    m_SSViewTop.Init(wDocumentTop, _
                                    xmlRoot.GetAttribute("title"), _
                                    m_objSchedule.isSpecifierSpreadSheet, _
                                    hasPPs)

                    '
                    'options for xslt
                    xmlDoc.DocumentElement.SetAttribute("resourcePath", MakeResource(enResType.enrtDataWithPath, ""))
                    ' The XSL reads the resourcePath, currencySymbol, filterBy and runMode
                    ' attributes from the root. Adding them directly to the model XML passes them
                    ' in without using XSLT parameters.
                    xmlDoc.DocumentElement.SetAttribute("currencySymbol", m_objSchedule.NBSCurrencyString)
                    ' A filterBy of "-" is the same value as the "Show all progress periods"
                    ' option in the navigation select, so the first render shows every period.
                    xmlDoc.DocumentElement.SetAttribute("filterBy", "-")
                    xmlDoc.DocumentElement.SetAttribute("runMode", RunMode.ToString)

                    'main
                    m_SSViewMain = New SpreadSheetMain

                    ' XsltSettings(False, False) turns off the XSLT document() function and
                    ' embedded script, so the stylesheet loaded from resources can only transform
                    ' the given XML.
                    Dim xTran As New System.Xml.Xsl.XslCompiledTransform
                    Dim xSet As New XsltSettings(False, False)
                    Dim XSL As New XmlDocument
                    XSL.LoadXml(My.Resources.XSL_QUAVOVEXCosting)

                    ' The stylesheet is loaded from its root element with no resolver, so it
                    ' cannot pull in other files.
                    xTran.Load(XSL.DocumentElement, xSet, Nothing)
                    'Create a writer...
                    Dim writer As IO.TextWriter = New IO.StringWriter
                    '...and transform.
                    xTran.Transform(xmlDoc, Nothing, writer)
                    ' The transform output replaces the inner HTML of the tdContent cell in the
                    ' main frame. The main view is created before this but initialised after it,
                    ' so the view is set up against the finished table.
                    wDocumentMain.GetElementById("tdContent").InnerHtml = writer.ToString
                    'Dispose of the stream
                    writer.Flush()
                    writer.Close()
                    writer.Dispose()
                    ' The main view uses a different Init overload before any progress period
                    ' exists, passing the specifier flag. Once periods exist, only the document is
                    ' passed.
                    If m_objSchedule.ProgressPeriods.Count = 0 Then
                        m_SSViewMain.Init(wDocumentMain, m_objSchedule.isSpecifierSpreadSheet)
                    Else
                        m_SSViewMain.Init(wDocumentMain)
                    End If

                    ' This must run after the top view is initialised, because UpdateTopPanel
                    ' writes straight into m_SSViewTop.
                    UpdateTopPanel()

                    'bottom
                    m_SSViewBottom = New SpreadSheetBottom
                    m_SSViewBottom.Init(wDocumentBottom, m_objSchedule.isSpecifierSpreadSheet)

                    ' UpdateNavigation writes into both the top and bottom documents, so it must
                    ' come after the bottom view is created.
                    UpdateNavigation()
                    UpdateMenuItems()
                    Dim strCurrentPPName As String = ""

                    ' The current period is looked up by CurrentPPKey. When there are no periods
                    ' the lookup yields no period, the title stays "", and the host receives an
                    ' empty title for the remove-period menu.
                    Dim objPP As ProgressPeriod = m_objSchedule.ProgressPeriods(m_objSchedule.CurrentPPKey)
                    If Not objPP Is Nothing Then
                        strCurrentPPName = objPP.Title
                    End If
                    RaiseEvent EnableRemovePPMenu(strCurrentPPName.TrimEnd)

                    ' Init hid the browser while the frames loaded. It is only shown again here,
                    ' after the content has been built.
                    m_wbSpreadSheet.BringToFront()
                    m_wbSpreadSheet.Visible = True
                End If

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Method to load the top panel
    ''' </summary>
    ''' <param name="strFilter"></param>
    ''' <remarks></remarks>
    Private Sub UpdateTopPanel(Optional strFilter As String = "-")


        ' With no progress periods the panel is in tender mode: no period name is shown, the
        ' amount shown is the contract sum with the currency symbol in front, and the title comes
        ' from the model. The method then returns early.
        If m_objSchedule.ProgressPeriods.Count = 0 Then

            m_SSViewTop.SetHeadingText(False, False)
            m_SSViewTop.PPName = Nothing

            m_SSViewTop.AmountDue = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnContractSum)

            m_SSViewTop.ScheduleTitle = m_objSchedule.Title
            Exit Sub
        End If

        ' This tells SetHeadingText whether at least one variation or additional payment exists,
        ' so the heading can mention them.
        Dim hasVarOrAdditional As Boolean = False
        If m_objSchedule.Variations.Count > 0 Or _
            m_objSchedule.AdditionalPayments.Count > 0 Then

            hasVarOrAdditional = True
        End If

        With m_SSViewTop

            .SetHeadingText(True, hasVarOrAdditional)

            'if the filter is not -
            If strFilter <> "-" Then
                'update with the constraint
                Try
                    'new
                    .PPName = m_objSchedule.ReturnThisProgressPeriodTitle(strFilter)
                    ' When a filter key is given, the period name, the amount due for that period
                    ' and the certified cost to date up to that period are shown. If any of these
                    ' calls throws, the error is swallowed and those fields keep their earlier
                    ' text, while the revised contract sum below is still updated.
                    .AmountDue = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnAmountToPayThisProgressPeriod(strFilter))
                    .AmountToDate = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnCertifiedCostToDate(strFilter))
                Catch ex As Exception

                End Try

            Else
                ' With the "-" filter, the panel shows the current period's title and amount due.
                ' Cost to date is taken from the overload with no period argument.
                .PPName = m_objSchedule.ReturnThisProgressPeriodTitle(m_objSchedule.CurrentPPKey)
                .AmountDue = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnAmountToPayThisProgressPeriod(m_objSchedule.CurrentPPKey))
                .AmountToDate = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnCertifiedCostToDate())
            End If
            ' The revised contract sum is refreshed whenever at least one period exists, whatever
            ' the filter.
            .RevisedContractSum = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnContractSum)
        End With
    End Sub

    ''' <summary>
    ''' Extracted the updating of the menu items to this sub
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateMenuItems()
        ' Insert menu items are only enabled once a progress period exists.
        If m_objSchedule.ProgressPeriods.Count > 0 Then
            RaiseEvent EnableInsertMenuItems(True)
        Else
            RaiseEvent EnableInsertMenuItems(False)
        End If

        ' The view-schedule menu item is enabled only when the model holds a non-empty original
        ' schedule location.
        RaiseEvent EnableViewScheduleMenuItem(Not String.IsNullOrEmpty(m_objSchedule.OriginalSchedulerFileLocation))
    End Sub

    ''' <summary>
    ''' Method to load the navigation select 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateNavigation(Optional strFilter As String = "-")
        ' Exceptions anywhere in the rebuild are swallowed. The construction count after this
        ' block is only written if the method runs past it.
        Try
            ' With no periods, both panels hide the variation, additional-payment and totals text
            ' and show the contract-sum text. Each navigation select is reduced to a single "..."
            ' option.
            If m_objSchedule.ProgressPeriods.Count = 0 Then
                '
                'top
                m_SSViewTop.HTMLDocument.GetElementById("spnVarTextStart").Style = "display:none;"
                m_SSViewTop.HTMLDocument.GetElementById("spnVarTextEnd").Style = "display:none;"
                m_SSViewTop.HTMLDocument.GetElementById("spnAddTextStart").Style = "display:none;"
                m_SSViewTop.HTMLDocument.GetElementById("spnAddTextEnd").Style = "display:none;"
                m_SSViewTop.HTMLDocument.GetElementById("spnNoOfVars").InnerText = ""
                m_SSViewTop.HTMLDocument.GetElementById("spnNoOfAdd").InnerText = ""

                m_SSViewTop.HTMLDocument.GetElementById("spnTotalsText").Style = "display:none;"
                m_SSViewTop.HTMLDocument.GetElementById("spnContractSumText").Style = "display:inline"
                '
                'clear options first
                Dim myOptionElem As Object
                ' The select is reached through the raw DomDocument, which is typed as Object, so
                ' these calls are late-bound. Setting options.length to 0 removes every existing
                ' option before the new ones are added.
                Dim mySelectElem As Object = m_SSViewTop.HTMLDocument.DomDocument.getElementById("selNavigation")
                mySelectElem.options.length = 0
                Dim myNewOption As Object = m_SSViewTop.HTMLDocument.DomDocument.createElement("option")
                myNewOption.text = "..."
                myNewOption.value = "..."
                mySelectElem.add(myNewOption)
                '14/09/2011 - reference the values rather than set them
                myOptionElem = myNewOption
                myNewOption = Nothing
                '
                'bottom
                '
                'clear options first
                mySelectElem = m_SSViewBottom.HTMLDocument.DomDocument.getElementById("selNavigation")
                ' The same clearing and "..." option as for the top panel, applied to the bottom
                ' panel's select.
                mySelectElem.options.length = 0
                myNewOption = m_SSViewBottom.HTMLDocument.DomDocument.createElement("option")
                myNewOption.text = "..."
                myNewOption.value = "..."
                mySelectElem.add(myNewOption)
                '14/09/2011 - reference the values rather than set them
                myOptionElem = myNewOption
                myNewOption = Nothing

                m_SSViewBottom.HTMLDocument.GetElementById("spnVarTextStart").Style = "display:none;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnVarTextEnd").Style = "display:none;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnAddTextStart").Style = "display:none;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnAddTextEnd").Style = "display:none;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnNoOfVars").InnerText = ""
                m_SSViewBottom.HTMLDocument.GetElementById("spnNoOfAdd").InnerText = ""

                m_SSViewBottom.HTMLDocument.GetElementById("spnTotalsText").Style = "display:none;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnContractSumText").Style = "display:inline"
                ' This Exit Sub returns before the construction count is written at the end of the
                ' method, so with no periods that count is not refreshed here.
                Exit Sub
            End If

            '
            'handled them some other way
            '
            'top
            m_SSViewTop.HTMLDocument.GetElementById("spnVarTextStart").Style = "display:inline"
            ' Once periods exist, the variation text and count are always shown, and the totals
            ' text replaces the contract-sum text.
            m_SSViewTop.HTMLDocument.GetElementById("spnVarTextEnd").Style = "display:inline;"
            m_SSViewTop.HTMLDocument.GetElementById("spnNoOfVars").InnerText = CStr(m_objSchedule.Variations.Count)

            m_SSViewTop.HTMLDocument.GetElementById("spnTotalsText").Style = "display:inline;"
            m_SSViewTop.HTMLDocument.GetElementById("spnContractSumText").Style = "display:none;"
            ' The additional-payment text and count are shown only when there is at least one
            ' additional payment. Otherwise all three spans are hidden.
            If m_objSchedule.AdditionalPayments.Count > 0 Then
                m_SSViewTop.HTMLDocument.GetElementById("spnAddTextStart").Style = "display:inline;"
                m_SSViewTop.HTMLDocument.GetElementById("spnAddTextEnd").Style = "display:inline;"
                m_SSViewTop.HTMLDocument.GetElementById("spnNoOfAdd").Style = "display:inline;"
                m_SSViewTop.HTMLDocument.GetElementById("spnNoOfAdd").InnerText = CStr(m_objSchedule.AdditionalPayments.Count)
            Else
                m_SSViewTop.HTMLDocument.GetElementById("spnAddTextStart").Style = "display:none;"
                m_SSViewTop.HTMLDocument.GetElementById("spnAddTextEnd").Style = "display:none;"
                m_SSViewTop.HTMLDocument.GetElementById("spnNoOfAdd").Style = "display:none;"
            End If
            '
            'fix for the html select insert
            Try
                ' Each select is rebuilt inside its own Try, so a failure on the top select does
                ' not stop the bottom panel from being updated.
                Dim mySelectElem
                Dim myOptionElem
                Dim myNewOption
                mySelectElem = m_SSViewTop.HTMLDocument.DomDocument.getElementById("selNavigation")
                Dim Index As Integer = 0
                mySelectElem.options.length = 0
                myNewOption = m_SSViewTop.HTMLDocument.DomDocument.createElement("option")
                myNewOption.text = "Show all progress periods"
                ' Option 0 always carries the value "-". UpdateTopPanel,
                ' LoadAndDisplayModelFromObject and OFS_NavigationSelectChanged all treat "-" as
                ' "show every period".
                myNewOption.value = "-"
                mySelectElem.add(myNewOption)
                'option index
                Dim intOption As Integer = 1
                ' The periods come from ReturnSortedProgressPeriods, and option positions follow
                ' that order, starting at 1 after the show-all option.
                Dim oList As ArrayList = m_objSchedule.ReturnSortedProgressPeriods

                For Each obj As ProgressPeriod In oList
                    myNewOption = m_SSViewTop.HTMLDocument.DomDocument.createElement("option")
                    myNewOption.text = obj.Title
                    myNewOption.value = obj.Index
                    mySelectElem.add(myNewOption)

                    'check for selected
                    If strFilter.Equals(obj.Index) Then
                        ' Worked example: with sorted periods whose Index values are "1", "2" and
                        ' "3" and a filter of "2", the match happens on the second pass while
                        ' intOption is 2. The option showing "2" is then selected.
                        Index = intOption
                    End If
                    intOption += 1
                Next
                ' If nothing matches, as with the "-" filter, Index stays 0 and the show-all
                ' option is selected.
                mySelectElem.selectedIndex = Index
                '14/09/2011 - reference the values rather than set them
                myOptionElem = myNewOption
                myNewOption = Nothing
                '---
                mySelectElem = Nothing

            Catch ex As Exception

            End Try
            '
            'bottom
            '
            m_SSViewBottom.HTMLDocument.GetElementById("spnVarTextStart").Style = "display:inline"
            ' This mirrors the top panel: the same spans, counts and show-all select, rebuilt in
            ' the bottom frame.
            m_SSViewBottom.HTMLDocument.GetElementById("spnVarTextEnd").Style = "display:inline;"
            m_SSViewBottom.HTMLDocument.GetElementById("spnNoOfVars").InnerText = CStr(m_objSchedule.Variations.Count)

            m_SSViewBottom.HTMLDocument.GetElementById("spnTotalsText").Style = "display:inline;"
            m_SSViewBottom.HTMLDocument.GetElementById("spnContractSumText").Style = "display:none;"
            If m_objSchedule.AdditionalPayments.Count > 0 Then
                m_SSViewBottom.HTMLDocument.GetElementById("spnAddTextStart").Style = "display:inline;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnAddTextEnd").Style = "display:inline;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnNoOfAdd").Style = "display:inline;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnNoOfAdd").InnerText = CStr(m_objSchedule.AdditionalPayments.Count)
            Else
                m_SSViewBottom.HTMLDocument.GetElementById("spnAddTextStart").Style = "display:none;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnAddTextEnd").Style = "display:none;"
                m_SSViewBottom.HTMLDocument.GetElementById("spnNoOfAdd").Style = "display:none;"
            End If
            '
            'fix for the html select insert
            Try
                Dim mySelectElem
                Dim myOptionElem
                Dim myNewOption
                ' The bottom select is built exactly like the top one, so both selects always list
                ' the same options and have the same selection.
                mySelectElem = m_SSViewBottom.HTMLDocument.DomDocument.getElementById("selNavigation")
                Dim Index As Integer = 0
                mySelectElem.options.length = 0
                myNewOption = m_SSViewBottom.HTMLDocument.DomDocument.createElement("option")
                myNewOption.text = "Show all progress periods"
                myNewOption.value = "-"
                mySelectElem.add(myNewOption)

                'option index
                Dim intOption As Integer = 1

                Dim oList As ArrayList = m_objSchedule.ReturnSortedProgressPeriods

                For Each obj As ProgressPeriod In oList
                    myNewOption = m_SSViewBottom.HTMLDocument.DomDocument.createElement("option")
                    myNewOption.text = obj.Title
                    myNewOption.value = obj.Index
                    mySelectElem.add(myNewOption)

                    'check for selected
                    If strFilter.Equals(obj.Index) Then
                        Index = intOption
                    End If
                    intOption += 1
                Next

                mySelectElem.selectedIndex = Index
                '14/09/2011 - reference the values rather than set them
                myOptionElem = myNewOption
                myNewOption = Nothing
                '---
                mySelectElem = Nothing
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' Both panels show the number of construction items. This is reached only on the path
        ' where progress periods exist.
        m_SSViewTop.HTMLDocument.GetElementById("spnNoOfConst").InnerText = CStr(m_objSchedule.GetNumberOfConstructionItems)
        m_SSViewBottom.HTMLDocument.GetElementById("spnNoOfConst").InnerText = CStr(m_objSchedule.GetNumberOfConstructionItems)
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Method to initialise the application
    ''' </summary>
    ''' <param name="filename">the file to load</param>
    ''' <param name="title">the title of hte file to load</param>
    ''' <param name="enumRunMode"></param>
    ''' <param name="objPWin"></param>
    ''' <remarks></remarks>
    Friend Sub Init(filename As String, title As String, enumRunMode As CTRunMode, objPWin As IWin32Window)
        ' The browser is hidden during the reload. Application.DoEvents processes pending window
        ' messages so the hide takes effect before the new load starts.
        m_wbSpreadSheet.Visible = False
        Application.DoEvents()
        ' Resetting both flags lets DocumentCompleted and the timer tick run their stages again
        ' for the new page.
        m_boolOuterFramesetComplete = False
        m_boolInnerFramesetComplete = False
        RunMode = enumRunMode
        ParentWindow = objPWin
        ' The model is read from disk, and then its FileName is set to the path it was loaded
        ' from. Save and send both rely on that path.
        m_objSchedule = CostTrackingSpreadSheet.LoadFromDisk(filename)
        m_objSchedule.FileName = filename
        m_strSpreadSheetTitle = title

        ' Navigating to the outer frameset starts the DocumentCompleted and timer chain that
        ' builds the display.
        m_wbSpreadSheet.Navigate(MakeResource(enResType.enrtHTML, "NBSCT_SpreadSheetOuter.htm"))
        m_strSelectedText = ""
        m_strSelectedItemId = ""
        ' A freshly loaded schedule starts clean, so closing it straight away asks nothing.
        m_boolIsDirty = False

        ' A new quick-navigation form is built for each loaded schedule and filled with HTML
        ' produced from the model.
        m_frmQuickNav = New frmQuickNav
        m_frmQuickNav.Init(Me, m_objSchedule.Title)
        m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)
    End Sub

    ''' <summary>
    ''' Method to create a spreadsheet from the endpoint
    ''' </summary>
    ''' <param name="objSched"></param>
    ''' <remarks></remarks>
    Friend Sub InitFromObject(ByRef objSched As CostTrackingSpreadSheet)
        ' This runs the same sequence as Init, but takes a model object the caller has already
        ' built instead of reading a file. The run mode and parent window keep their current
        ' values, and FileName is left as the model holds it.
        m_wbSpreadSheet.Visible = False
        Application.DoEvents()
        m_boolOuterFramesetComplete = False
        m_boolInnerFramesetComplete = False
        RunMode = RunMode
        ParentWindow = ParentWindow
        m_objSchedule = objSched
        m_strSpreadSheetTitle = m_objSchedule.Title

        m_wbSpreadSheet.Navigate(MakeResource(enResType.enrtHTML, "NBSCT_SpreadSheetOuter.htm"))
        m_strSelectedText = ""
        m_strSelectedItemId = ""
        m_boolIsDirty = False

        m_frmQuickNav = New frmQuickNav
        m_frmQuickNav.Init(Me, m_objSchedule.Title)
        m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)

    End Sub

    ''' <summary>
    ''' clean up
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SetAllObjectsToNothing()
        ' Only the file name, the browser and the quick-navigation references are cleared. The
        ' model and view objects stay referenced.
        m_strSpreadSheetFileName = ""
        m_wbSpreadSheet = Nothing
        m_frmQuickNav = Nothing
    End Sub

    ''' <summary>
    ''' Method to save the open schedule to disk
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SaveOpenSpreadSheetToDisk(Optional strLocation As String = Nothing)
        ' Nothing happens without a loaded model. Otherwise the model is saved to the given path,
        ' or to the model's default when no path is given, and the dirty flag and save items are
        ' cleared.
        If Not m_objSchedule Is Nothing Then
            If Not strLocation Is Nothing Then
                CostTrackingSpreadSheet.SaveToDisk(m_objSchedule, strLocation)
            Else
                CostTrackingSpreadSheet.SaveToDisk(m_objSchedule)
            End If
            m_boolIsDirty = False
            RaiseEvent EnableSaveItems(False)
        End If

    End Sub

    ''' <summary>
    ''' reload the model from the object 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadAndDisplayModelFromObject(Optional strFilter As String = "-")

        ' This is the full re-render used after any change to the model's structure. It redoes the
        ' main-table transform, the top panel, both navigation selects and the menu events, and
        ' the filter is passed through to each of them.
        Dim xTran As New System.Xml.Xsl.XslCompiledTransform
        Dim xSet As New XsltSettings(False, False)
        Dim XSL As New XmlDocument
        XSL.LoadXml(My.Resources.XSL_QUAVOVEXCosting)

        xTran.Load(XSL.DocumentElement, xSet, Nothing)
        'Create a writer...
        Dim writer As IO.TextWriter = New IO.StringWriter

        ' A fresh XML document is taken from the model on each call, so the render always reflects
        ' the model's current state.
        Dim xmlDoc As XmlDocument = m_objSchedule.ReturnXML
        xmlDoc.DocumentElement.SetAttribute("resourcePath", MakeResource(enResType.enrtDataWithPath, ""))
        xmlDoc.DocumentElement.SetAttribute("currencySymbol", m_objSchedule.NBSCurrencyString)
        ' filterBy carries the chosen period key, or "-" for all periods, into the XSL. This is
        ' how a navigation choice limits which period columns are drawn.
        xmlDoc.DocumentElement.SetAttribute("filterBy", strFilter)
        xmlDoc.DocumentElement.SetAttribute("runMode", RunMode.ToString)
        '...and transform.
        xTran.Transform(xmlDoc, Nothing, writer)
        ' Replacing the table HTML rebuilds every input element. Any class names or values the
        ' focus and blur handlers had set on the old elements are lost.
        m_SSViewMain.HTMLDocument.GetElementById("tdContent").InnerHtml = writer.ToString

        ' The panels are refreshed with the same filter as the table, so the period name, amounts
        ' and select selection match the columns shown.
        UpdateTopPanel(strFilter)
        UpdateNavigation(strFilter)
        UpdateMenuItems()

        Dim strCurrentPPName As String = ""

        ' The current period is looked up again, because the change that led to this render may
        ' have added, removed or renamed it.
        Dim objPP As ProgressPeriod = m_objSchedule.ProgressPeriods(m_objSchedule.CurrentPPKey)
        If Not objPP Is Nothing Then
            strCurrentPPName = objPP.Title
        End If

        RaiseEvent EnableRemovePPMenu(strCurrentPPName.TrimEnd)
        ' The writer is disposed only after its text has been used. If an earlier step throws, the
        ' method ends before reaching here.
        writer.Flush()
        writer.Close()
        writer.Dispose()
    End Sub

    ''' <summary>
    ''' Method to handle the call to remove an item from the spreadsheet
    ''' </summary>
    ''' <param name="enmItemType">the schedule item type</param>
    ''' <param name="strId">the key for the item</param>
    ''' <remarks></remarks>
    Public Sub RemoveItem(Optional enmItemType As SchedulerPriceableItemType = SchedulerPriceableItemType.Construction, Optional strId As String = Nothing)
        ' Every exception in the removal is swallowed, including a failed lookup.
        Try
            ' When no id is passed, the type argument is ignored and the remembered selection is
            ' used instead. For example, after focus on "var_3_2", SelectedItem stored Variation
            ' and "3", so RemoveItem() removes variation "3".
            If strId Is Nothing Then
                enmItemType = m_enmSelectedItemType
                strId = m_strSelectedItemId
            End If
            ' Each branch asks for confirmation using the item's trimmed title. Only on Yes does
            ' it remove the item from the model, mark the schedule dirty, re-render and refresh
            ' the quick-navigation HTML.
            Select Case enmItemType
                Case SchedulerPriceableItemType.Construction
                    Dim objConstruction As Construction = Nothing
                    objConstruction = m_objSchedule.Constructions(strId)

                    If Not objConstruction Is Nothing Then
                        If MessageBox.Show("Are you sure you want to remove the construction '" & objConstruction.Title.TrimEnd & "' ?", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                            m_objSchedule.RemoveItem(enmItemType, strId)
                            m_boolIsDirty = True
                            RaiseEvent EnableSaveItems(True)
                            LoadAndDisplayModelFromObject()
                            m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)
                        End If
                    End If

                Case SchedulerPriceableItemType.Variation

                    Dim objVariation As Variation = Nothing
                    objVariation = m_objSchedule.Variations(strId)

                    If Not objVariation Is Nothing Then
                        If MessageBox.Show("Are you sure you want to remove the instruction item '" & objVariation.Title.TrimEnd & "' ?", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                            m_objSchedule.RemoveItem(enmItemType, strId)
                            m_boolIsDirty = True
                            RaiseEvent EnableSaveItems(True)
                            LoadAndDisplayModelFromObject()
                            m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)
                        End If
                    End If

                Case SchedulerPriceableItemType.AdditionalPayment
                    ' Additional payments are held as Construction objects in their own
                    ' collection, so the same type is used here.
                    Dim objAdd As Construction = Nothing
                    objAdd = m_objSchedule.AdditionalPayments(strId)

                    If Not objAdd Is Nothing Then
                        If MessageBox.Show("Are you sure you want to remove the additional payment '" & objAdd.Title.TrimEnd & "' ?", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                            m_objSchedule.RemoveItem(enmItemType, strId)
                            m_boolIsDirty = True
                            RaiseEvent EnableSaveItems(True)
                            LoadAndDisplayModelFromObject()
                            m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)
                        End If
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Method to remove the current progress period
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveCurrentProgressPeriod()

        ' Nothing happens without a model or a progress-period collection.
        If Not m_objSchedule Is Nothing AndAlso _
            Not m_objSchedule.ProgressPeriods Is Nothing Then

            'This could be the final 'progress period' - check it
            'And if so, display a different warning message
            Dim strTitle As String = ""
            ' The title is read before removal so the prompt can name the period. If no period
            ' matches the current key, the title is "".
            Dim objPP As ProgressPeriod = m_objSchedule.ProgressPeriods(m_objSchedule.CurrentPPKey)
            If Not objPP Is Nothing Then
                strTitle = objPP.Title
            End If
            Dim strMsg As String = REMOVE_PP_MESSAGE_START & strTitle.TrimEnd
            ' When the current key is 1, the prompt warns that instruction items and additional
            ' payments will also go. This matches the clean-up below, which runs once the
            ' collection is empty.
            If m_objSchedule.CurrentPPKey = 1 Then
                strMsg &= REMOVE_FINAL_PP_MESSAGE
            Else
                strMsg &= REMOVE_PP_MESSAGE
            End If

            ' The default button is No, so pressing Enter keeps the period.
            If MessageBox.Show(strMsg, My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                Try
                    m_objSchedule.ProgressPeriods.Remove(m_objSchedule.CurrentPPKey)
                    ' When the last period is removed, every progress detail for a variation or
                    ' additional payment is deleted and both of those collections are cleared. The
                    ' spreadsheet then returns to its tender state.
                    If m_objSchedule.ProgressPeriods.Count = 0 Then
                        'remove the variations and the PS variation values
                        Dim _Keys As ArrayList = New ArrayList
                        For Each objProgDetail As ProgressDetail In m_objSchedule.ProgressDetails
                            If objProgDetail.ItemType = SchedulerPriceableItemType.Variation OrElse _
                               objProgDetail.ItemType = SchedulerPriceableItemType.AdditionalPayment Then

                                ' Detail keys are formed as item key, underscore, period key. The
                                ' added newline is trimmed off before Remove, so item "3" in
                                ' period "1" gives the key "3_1".
                                _Keys.Add(objProgDetail.PriceableItemKey & "_" & objProgDetail.ProgressPeriodKey & vbNewLine)
                            End If
                        Next
                        ' Keys are gathered first and removed in a second loop, because a
                        ' collection cannot be changed while a For Each is enumerating it.
                        For Each key As String In _Keys
                            m_objSchedule.ProgressDetails.Remove(key.TrimEnd)
                        Next

                        m_objSchedule.Variations.Clear()
                        m_objSchedule.AdditionalPayments.Clear()
                    End If
                    m_boolIsDirty = True
                    ' The host receives the title of the period that was just removed, not the new
                    ' current period's title.
                    RaiseEvent EnableRemovePPMenu(strTitle.TrimEnd)
                    RaiseEvent EnableSaveItems(True)

                    LoadAndDisplayModelFromObject()


                Catch ex As Exception

                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Method to close checking whether the user wants to save
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloseSpreadSheet(Optional ByVal doNotAllowCancel As Boolean = False) As Object

        ' With nothing loaded, closing is always allowed. The Boolean is returned boxed in an
        ' Object.
        If m_objSchedule Is Nothing Then
            Return True
        End If

        ' If the schedule is not dirty, no prompt is shown, intReturn stays None, and the Case
        ' Else branch allows the close.
        Dim intReturn As DialogResult = DialogResult.None
        If m_boolIsDirty Then
            Dim strMsg As String = "The content of '" & m_objSchedule.Title & "' has changed." & vbNewLine & _
            "Do you want to save the changes?"

            Dim selButtons As MessageBoxButtons
            ' When the caller passes doNotAllowCancel, only Yes and No are offered, so the close
            ' cannot be refused.
            If Not doNotAllowCancel Then
                selButtons = MessageBoxButtons.YesNoCancel
            Else
                selButtons = MessageBoxButtons.YesNo
            End If

            intReturn = MessageBox.Show(strMsg, My.Settings.NBSCT_APPLICATION_TITLE, selButtons, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

        Dim boolAllowClose As Boolean = False


        Select Case intReturn
            Case DialogResult.Yes
                ' Yes saves to the model's default location and allows the close. The dirty flag
                ' is not cleared on this path.
                CostTrackingSpreadSheet.SaveToDisk(m_objSchedule)
                boolAllowClose = True

            Case DialogResult.Cancel
                boolAllowClose = False
            Case DialogResult.No
                boolAllowClose = True
            Case Else
                boolAllowClose = True    'DialogResult.Ok and DialogResult.None
        End Select
        If boolAllowClose Then
            ' The host is sent Nothing so it can clear the remove-period menu text, but only when
            ' the close goes ahead.
            RaiseEvent EnableRemovePPMenu(Nothing)
        End If

        Return boolAllowClose
    End Function

    ''' <summary>
    ''' Method to print the spreadsheet
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrintSpreadsheet()
        If Not m_objSchedule Is Nothing Then
            ' The print manager is given the parent window, and its wizard receives the whole
            ' model.
            Dim objPManager As New clsPrintManager(m_objParentWindow)
            objPManager.PrintWizard(m_objSchedule)
        End If

    End Sub

    ''' <summary>
    ''' Method to export the current spreadsheet to the chosen filename
    ''' </summary>
    ''' <param name="strFilePath"></param>
    ''' <remarks></remarks>
    Public Sub ExportSpreadSheet(ByVal strFilePath As String)
        'create the xlst transform
        Try

            ' The CSV is produced by an XSLT over the model's XML and written straight to the
            ' target file.
            Dim locXSLTransform As New System.Xml.Xsl.XslCompiledTransform()
            Dim locXSLTSettings As New System.Xml.Xsl.XsltSettings(False, False)

            Dim XMLDoc As New System.Xml.XmlDocument
            ' Every comma is removed from the serialised XML before the transform, in numbers and
            ' titles alike. No comma can reach the CSV output from the data.
            XMLDoc.LoadXml(m_objSchedule.ReturnXML.OuterXml.Replace(",", ""))

            Dim XSL As New System.Xml.XmlDocument
            ' Specifier spreadsheets use their own CSV stylesheet.
            If m_objSchedule.isSpecifierSpreadSheet = True Then
                XSL.LoadXml(My.Resources.XSL_CSVTransform_Spec)
            Else
                XSL.LoadXml(My.Resources.XSL_CSVTransform)
            End If

            locXSLTransform.Load(XSL, locXSLTSettings, Nothing)
            'create a streamed file
            Dim locOutputFileStream As New IO.FileStream(strFilePath, IO.FileMode.Create)
            ' The output is encoded with Windows code page 1252, not UTF-8.
            Dim locOutputWriter As New System.Xml.XmlTextWriter(locOutputFileStream, System.Text.Encoding.GetEncoding(1252))
            'create a locOutputWriter

            locXSLTransform.Transform(XMLDoc, Nothing, locOutputWriter)

            ' The writer is flushed and closed before the underlying stream, so all buffered text
            ' reaches the file.
            locOutputWriter.Flush()
            locOutputWriter.Close()
            locOutputFileStream.Close()
            locOutputFileStream.Dispose()
            'clean up
            GC.Collect()
        Catch ex As Exception
            ' Any failure, from loading to writing, produces one generic error box instead of an
            ' exception.
            MessageBox.Show("There has been an error when exporting.", My.Settings.NBSCT_APPLICATION_TITLE, _
                   MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Method to send the current spreadsheet as an attachment 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SendSpreadSheet()

        ' The dialog's result decides the attachment: a saved copy of the spreadsheet file, or a
        ' CSV export.
        Dim frmSend As New frmSendTo

        If frmSend.ShowDialog(ParentWindow) = DialogResult.OK Then

            Dim FI As IO.FileInfo = Nothing

            If CBool(frmSend.AttachSpreadsheetFile) Then
                ' The copy is saved to the temp folder under the same file name the model was
                ' loaded from, for example "job.xml" becomes "<temp>\job.xml".
                Dim strFile As String = IO.Path.GetTempPath & New IO.FileInfo(m_objSchedule.FileName).Name
                CostTrackingSpreadSheet.SaveToDisk(m_objSchedule, strFile)
                FI = New IO.FileInfo(strFile)
            Else
                ' The CSV is named after the schedule title, so a title of "Phase 1" gives
                ' "<temp>\Phase 1.csv".
                Dim strFile As String = IO.Path.GetTempPath & m_objSchedule.Title & ".csv"
                ExportSpreadSheet(strFile)
                FI = New IO.FileInfo(strFile)
            End If

            frmSend.ShowEmail(FI)

            ' The temp file is deleted once ShowEmail returns, and only if it exists. If the
            ' export failed and no file was written, nothing is deleted.
            If Not FI Is Nothing AndAlso FI.Exists Then
                My.Computer.FileSystem.DeleteFile(FI.FullName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Method to cut text
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CutText()
        ' This needs both the remembered HTML id and the selected text. Replace removes every
        ' occurrence of the selected text from the box's value, not only the selected span.
        ' Clipboard.SetText throws for an empty string.
        Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(m_strSelectedItemHTMLId)
        elm.DomElement.value = elm.DomElement.value.Replace(m_strSelectedText, "")
        elm.DomElement.select()
        Clipboard.SetText(m_strSelectedText)
    End Sub

    ''' <summary>
    ''' Method to copy text
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CopyText()
        ' This copies the text last reported by OFS_TextSelected, not the live browser selection.
        Clipboard.SetText(m_strSelectedText)
    End Sub

    ''' <summary>
    ''' Method to paste
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PasteText()
        ' Any currently selected text is first removed from the box's value. The box is then
        ' focused and the clipboard text is written into the document's current selection range,
        ' which inserts it at the caret.
        Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(m_strSelectedItemHTMLId)
        Try
            If Not String.IsNullOrEmpty(m_strSelectedText) Then
                elm.DomElement.value = elm.DomElement.value.Replace(m_strSelectedText, "")
            End If
        Catch ex As Exception

        End Try
        elm.DomElement.Focus()
        m_SSViewMain.HTMLDocument.DomDocument.selection.createRange().text = Clipboard.GetText()

    End Sub

    ''' <summary>
    ''' called when a select window updates
    ''' </summary>
    ''' <param name="strElementId"></param>
    ''' <remarks></remarks>
    Private Sub SelectedItem(strElementId As String)

        ' This works out which model item an input box belongs to, from its HTML id. It then
        ' updates the remove-menu state and the remembered selection.
        Dim strItemId As String
        Dim strTitle As String = ""
        Dim enumType As SchedulerPriceableItemType = SchedulerPriceableItemType.Variation

        ' Worked ids: "con_05" gives Construction "05", "05_2" gives Construction "05", "pay1_2"
        ' gives AdditionalPayment "pay1", and "var_3_2" gives Variation "3". Any id that does not
        ' start with "var" takes its key from the first or second part and is then typed by a
        ' "pay" prefix.
        Dim arrElemId = Split(strElementId, "_")

        If Not strElementId.StartsWith("var") Then
            If strElementId.StartsWith("con") Then
                strItemId = arrElemId(1)
            Else
                strItemId = arrElemId(0)
            End If
            If strItemId.StartsWith("pay") Then
                enumType = SchedulerPriceableItemType.AdditionalPayment
            Else
                enumType = SchedulerPriceableItemType.Construction
            End If
        Else
            strItemId = arrElemId(1)
        End If

        Select Case enumType
            Case SchedulerPriceableItemType.Construction
                Dim objCon As Construction = m_objSchedule.Constructions(strItemId)
                ' The "00" and "PS" construction rows never produce a title, so they cannot become
                ' the selected item.
                If Not objCon Is Nothing AndAlso objCon.Index <> "00" AndAlso objCon.Index <> "PS" Then
                    strTitle = objCon.Title
                    ' For constructions the remove menu is sent Nothing, so constructions are not
                    ' offered for removal by title, even though the item is still remembered
                    ' below.
                    RaiseEvent EnableRemoveMenuItem(Nothing)
                End If
            Case SchedulerPriceableItemType.Variation
                Dim objVar As Variation = m_objSchedule.Variations(strItemId)
                If Not objVar Is Nothing Then
                    strTitle = objVar.Title
                    RaiseEvent EnableRemoveMenuItem(strTitle.TrimEnd)
                End If
            Case SchedulerPriceableItemType.AdditionalPayment
                Dim objPayment As Construction = m_objSchedule.AdditionalPayments(strItemId)
                If Not objPayment Is Nothing Then
                    strTitle = objPayment.Title
                    RaiseEvent EnableRemoveMenuItem(strTitle.TrimEnd)
                End If
        End Select

        ' An empty title means no removable item. The remembered id is cleared and the remove menu
        ' is sent Nothing.
        If String.IsNullOrEmpty(strTitle) Then
            m_strSelectedItemId = ""
            RaiseEvent EnableRemoveMenuItem(Nothing)
        Else
            ' Both the key and the type are stored, so that a later RemoveItem() with no arguments
            ' acts on this item.
            m_strSelectedItemId = strItemId
            m_enmSelectedItemType = enumType

            Dim strCurrentPPName As String = ""

            Dim objPP As ProgressPeriod = m_objSchedule.ProgressPeriods(m_objSchedule.CurrentPPKey)
            If Not objPP Is Nothing Then
                strCurrentPPName = objPP.Title
            End If
            RaiseEvent EnableRemovePPMenu(strCurrentPPName.TrimEnd)

        End If
    End Sub

#End Region

#Region "Event raising methods"

    ''' <summary>
    ''' Method to raise the view original schedule event
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_ViewScheduleOfWork()
        ' The original schedule location is passed to the host as it stands, which may be Nothing
        ' or empty.
        RaiseEvent ViewScheduleOfWork(m_objSchedule.OriginalSchedulerFileLocation)
    End Sub

    ''' <summary>
    ''' Method to handle the request to rename
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_RenameTitle()
        ' The dialog's text is read before the dialog is disposed. An empty title leaves
        ' everything unchanged.
        Dim frmRename As New frmNewTitle()
        If frmRename.ShowDialog(ParentWindow) = DialogResult.OK Then

            Dim title As String = frmRename.txtNewTitle.Text
            frmRename.Dispose()
            frmRename = Nothing
            If Not String.IsNullOrEmpty(title) Then
                m_objSchedule.Title = title
                m_boolIsDirty = True
                RaiseEvent EnableSaveItems(True)
                ' A re-render is needed because the title appears both in the top panel and in the
                ' XML the main table is built from.
                LoadAndDisplayModelFromObject()

            End If
        End If
    End Sub

#Region "Top panel"
    ''' <summary>
    ''' Method to navigate main thread
    ''' </summary>
    ''' <param name="strName"></param>
    ''' <remarks></remarks>
    Public Sub OFS_NavigateMain(ByVal strName As String)
        ' Page script passes an element id from the main frame, and that element gets focus.
        m_SSViewMain.HTMLDocument.GetElementById(strName).Focus()
    End Sub

#End Region

#Region "Quick navigation"

    ''' <summary>
    ''' The quick-navigation form is kept for the life of the loaded schedule. Init replaces it, and
    ''' SetAllObjectsToNothing clears it.
    ''' </summary>
    Private WithEvents m_frmQuickNav As frmQuickNav

    ''' <summary>
    ''' Method to show the quick navigation form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_ShowQuickNavigation(Optional IsTopPanel As Boolean = True)

        ' The form is rebuilt on demand if it was cleared.
        If m_frmQuickNav Is Nothing Then
            m_frmQuickNav = New frmQuickNav
            m_frmQuickNav.Init(Me, m_objSchedule.Title)
            m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)
        End If

        With m_frmQuickNav

            ' The HTML is refreshed on every show, so the outline matches the model even if an
            ' edit did not refresh it.
            .SetHTML(ReturnQuickNavigationHtml)
            '
            'Grab the position of the button in the panel
            '
            Dim _start As New Point(0, 0)
            ' The button's offset rectangle is relative to its offset parent. Adding the offsets
            ' of each parent in turn gives its position within the frame's document. From the top
            ' panel, the form is anchored at the button's bottom-left corner.
            If IsTopPanel Then
                Dim elmBtn As HtmlElement = m_SSViewTop.HTMLDocument.GetElementById("imgOutline")
                _start.Y = elmBtn.OffsetRectangle.Bottom
                _start.X = elmBtn.OffsetRectangle.Left

                Dim elmOffset As HtmlElement = elmBtn.OffsetParent
                Do Until elmOffset Is Nothing

                    _start.X += elmOffset.OffsetRectangle.Left
                    _start.Y += elmOffset.OffsetRectangle.Top

                    elmOffset = elmOffset.OffsetParent
                Loop
            Else
                Dim elmBtn As HtmlElement = m_SSViewBottom.HTMLDocument.GetElementById("imgOutline")
                _start.Y = elmBtn.OffsetRectangle.Top
                _start.X = elmBtn.OffsetRectangle.Left

                Dim elmOffset As HtmlElement = elmBtn.OffsetParent

                Do Until elmOffset Is Nothing

                    _start.X += elmOffset.OffsetRectangle.Left
                    _start.Y += elmOffset.OffsetRectangle.Top

                    elmOffset = elmOffset.OffsetParent
                Loop
                ' From the bottom panel, the form is placed so its bottom edge sits just above the
                ' frame. For example, a browser 700 high, a button top of 20 and a form 300 high
                ' give 700 - (60 - 20) - 300 = 360.
                _start.Y = m_wbSpreadSheet.Height - (60 - _start.Y) - m_frmQuickNav.Height

            End If

            ' The point is worked out in the browser's client coordinates and turned into screen
            ' coordinates for the form's Location.
            _start = m_wbSpreadSheet.PointToScreen(_start)

            .Location = _start

            ' Each call toggles the form: a hidden form is shown and kept on top, and a visible
            ' one is hidden.
            If Not .Visible Then
                .Show()
                .TopMost = True
            Else
                .Hide()
            End If

        End With

    End Sub

    ''' <summary>
    ''' Method to return the quicknavigation html
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReturnQuickNavigationHtml() As String
        ' The model's XML is transformed with the quick-navigation stylesheet into an HTML string.
        ' Script and document() are disabled, as in the main render.
        Dim xTran As New System.Xml.Xsl.XslCompiledTransform
        Dim xSet As New XsltSettings(False, False)
        Dim xmlDoc As XmlDocument = m_objSchedule.ReturnXML
        Dim XSL As New System.Xml.XmlDocument
        XSL.LoadXml(My.Resources.XSL_QuickNavigation)
        xTran.Load(XSL.DocumentElement, xSet, Nothing)
        Dim writer As IO.StringWriter = New IO.StringWriter
        ' Only resourcePath is added for this stylesheet. The currency, filter and run-mode
        ' attributes are not needed here.
        xmlDoc.DocumentElement.SetAttribute("resourcePath", MakeResource(enResType.enrtDataWithPath, ""))
        xTran.Transform(xmlDoc, Nothing, writer)
        Return writer.ToString
    End Function

#End Region

#End Region

#Region "JavaScriptProxy methods"

#Region "Top Control"
    ''' <summary>
    ''' Method to update the amount text
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_Main_ModifyAmountDue()
        ' The main view's amount is copied with CStr, so no currency symbol or number formatting
        ' is added. Other writers of AmountDue add both.
        m_SSViewTop.AmountDue = CStr(m_SSViewMain.AmountDue)
    End Sub

#End Region

#Region "Tender Input"
    ''' <summary>
    ''' Method to focus the current row
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_FocusTenderInputBox(ByVal value As String)
        ' The focused box gets the inpCostFocus class. Paste is enabled but cut and copy are not,
        ' until OFS_TextSelected reports a selection.
        m_SSViewMain.HTMLDocument.GetElementById(value).DomElement.className = "inpCostFocus"
        RaiseEvent EnableCutCopyPasteMenuItem(False, False, True)
        'Set the global variable.
        If m_strSelectedItemHTMLId <> value Then
            ' SelectedItem only runs when focus moves to a different box, so tabbing back into the
            ' same box does not raise the menu events again.
            m_strSelectedItemHTMLId = value
            SelectedItem(value)
        End If

    End Sub

    ''' <summary>
    ''' Method to blur the current tendered sum box
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_BlurTenderInputBox(ByVal strItemId As String)
        ' On blur the box goes back to the plain class, and its text is rewritten from the model
        ' so it shows the formatted stored value.
        Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(strItemId)
        elm.DomElement.className = "inpCost"
        Dim strItemKey, strFormat As String
        Dim objConstruction As Construction
        ' "con_PS" is the provisional sums box and reads the schedule-level cost. Any other
        ' "con_<key>" box reads that construction's AgreedCost.
        If strItemId = "con_PS" Then
            elm.SetAttribute("value", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ProvisionalSumsContractCost))
        Else
            If strItemId.IndexOf("_") <> -1 Then
                strItemKey = Split(strItemId, "_")(1)
                objConstruction = m_objSchedule.Constructions.Item(strItemKey)
                strFormat = CostTrackingSpreadSheet.ReturnFormatedNumberAsString(objConstruction.AgreedCost)
                elm.SetAttribute("value", strFormat)
            Else
                ' An id without an underscore leaves the box restyled, but does not touch the
                ' model, the dirty flag or the menus.
                Exit Sub
            End If
        End If
        m_strSelectedItemId = ""
        ' Every blur that reaches here marks the schedule dirty, even if the value did not change.
        m_boolIsDirty = True
        RaiseEvent EnableCutCopyPasteMenuItem(False, False, False)
        RaiseEvent EnableRemoveMenuItem(Nothing)
        RaiseEvent EnableSaveItems(True)
    End Sub

    ''' <summary>
    ''' Method called on change of value in tender sum
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_DoTenderCalculations(ByVal value As String)
        'Test for a valid number.
        m_bSupressExceedWarning = False
        ' Clearing the exceed-warning flag here lets the next blur of an edited value show its
        ' warning again.
        Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(value)
        Dim strAmount As String = elm.GetAttribute("value").ToString
        ' An empty box counts as 0, so clearing a tender value stores 0.
        If strAmount = "" Then
            strAmount = "0"
        End If
        ' A non-numeric value is flagged in the box with a tooltip and is not stored, so the model
        ' keeps its previous cost.
        If IsNumeric(strAmount) = False Then
            elm.DomElement.className = "inpCostWrong"
            elm.DomElement.title = "Please enter a numeric value"
            Exit Sub
        Else
            'Store number, and reformat.
            Dim dblAmount As Double = CDbl(strAmount)

            elm.DomElement.className = "inpCostFocus"
            elm.DomElement.title = ""
            'store it in the object
            Dim strItemKey As String
            Dim objConstruction As Construction
            ' The id picks where the value goes: "con_PS" sets the provisional sums cost, and
            ' "con_05" sets construction "05"'s AgreedCost.
            If value = "con_PS" Then
                m_objSchedule.ProvisionalSumsContractCost = dblAmount
            Else
                If value.IndexOf("_") <> -1 Then
                    strItemKey = Split(value, "_")(1)
                    objConstruction = m_objSchedule.Constructions.Item(strItemKey)
                    objConstruction.AgreedCost = dblAmount
                Else
                    Exit Sub
                End If
            End If

            'Update the tender sum.
            m_SSViewMain.HTMLDocument.GetElementById("td_TenderSum").InnerHtml = "<b>" & m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnTenderSum) & "</b>"
            ' After any tender change, the top panel's amount is the recalculated tender sum, the
            ' same figure written into td_TenderSum.
            Dim strAmountDue As String = m_objSchedule.NBSCurrencyString
            strAmountDue &= CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnTenderSum)
            m_SSViewTop.AmountDue = strAmountDue

        End If
    End Sub

#End Region

#Region "Progress Period Input"
    ''' <summary>
    ''' Method to focus the progress period percentage select box
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub OFS_FocusPPInputBox(ByVal value As String)
        ' Like the tender focus handler, but for a percentage box, which uses the inpPerFocus
        ' class.
        Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(value)
        elm.DomElement.className = "inpPerFocus"

        RaiseEvent EnableCutCopyPasteMenuItem(False, False, True)
        'Set the global variable.
        If m_strSelectedItemHTMLId <> value Then
            m_strSelectedItemHTMLId = value
            SelectedItem(value)
        End If
    End Sub

    ''' <summary>
    ''' Method to handle the blur of the progress period percentage box
    ''' </summary>
    ''' <param name="strID">the Id of the HTML Element</param>
    ''' <remarks></remarks>
    Public Sub OFS_BlurPPInputBox(strID As String)
        ' Blur cleans the percentage box up. Empty, non-numeric and negative values are shown as
        ' 0, values over 100 need confirmation, and then the box is rewritten from the model.
        Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(strID)
        If Not elm Is Nothing Then
            'a cell has been modified
            'get the values
            '
            'if the cost to hand is zero
            'set the percentage to zero if negative
            Dim strAmount As String = elm.GetAttribute("value")
            ' An empty value is written back to the box as "0", so the check over 100 below reads
            ' a number.
            If String.IsNullOrEmpty(strAmount) Then
                elm.SetAttribute("value", "0")
                strAmount = "0"
            End If

            ' A non-numeric or negative value is replaced by "0" in the box. The model itself was
            ' already updated, or left alone, by the change handler.
            If IsNumeric(strAmount) = False Then
                'Store number, and reformat.
                elm.SetAttribute("value", "0")
                strAmount = "0"
            ElseIf CDbl(strAmount) < 0 Then
                elm.SetAttribute("value", "0")
                strAmount = "0"
            End If
            ' The warning is shown at most once per edited value, because the change handlers
            ' clear the flag and this sets it. Cancel reselects the box and marks it wrong, but
            ' whatever the change handler stored stays in the model.
            If m_bSupressExceedWarning = False AndAlso CDbl(elm.GetAttribute("value")) > 100 Then
                m_bSupressExceedWarning = True

                Dim frmWarning As New frmExceedWarning
                If frmWarning.ShowDialog(ParentWindow) = DialogResult.Cancel Then
                    'reselect
                    elm.DomElement.select()
                    elm.DomElement.className = "inpPerWrong"

                    Exit Sub
                End If
            End If
            'add clean styling
            elm.DomElement.className = "inpPer"
            '--Flag that a change has occurred.
            If strID.IndexOf("_") <> -1 Then
                ' Ids that do not start with "var" are "<item>_<period>", such as "05_2".
                ' Variation ids are "var_<key>_<period>", so "var_3_2" gives item "3" and period
                ' "2".
                Dim arrElmId = Split(strID, "_")
                Dim intType As Integer
                Dim strItemKey As String
                Dim strProgPeriod As String
                If Not strID.StartsWith("var") Then
                    intType = 0
                    strItemKey = arrElmId(0)
                    strProgPeriod = arrElmId(1)
                Else
                    intType = 1
                    strItemKey = arrElmId(1)
                    strProgPeriod = arrElmId(2)
                End If
                If intType = 0 Then
                    If strItemKey.StartsWith("pay") Then
                        elm.SetAttribute("value", Format(m_objSchedule.ReturnItemPercentageComplete(SchedulerPriceableItemType.AdditionalPayment, strItemKey, strProgPeriod), "0"))
                    Else
                        ' An unpriced construction showing "100" keeps that value, because the
                        ' model stores only a completion flag for it. Any other box is rewritten
                        ' from the model's percentage rounded to a whole number, so 33.3 is shown
                        ' as "33".
                        If m_objSchedule.Constructions.Item(strItemKey).AgreedCost = 0 AndAlso elm.GetAttribute("value") = "100" Then
                            elm.SetAttribute("value", Format(100, "0"))
                        Else
                            elm.SetAttribute("value", Format(m_objSchedule.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, strItemKey, strProgPeriod), "0"))
                        End If
                    End If

                Else
                    elm.SetAttribute("value", Format(m_objSchedule.ReturnItemPercentageComplete(SchedulerPriceableItemType.Variation, strItemKey, strProgPeriod), "0"))
                End If
                ' Once the box is restored, the selection is cleared, cut and copy are disabled,
                ' the remove menu is reset and save is enabled.
                m_strSelectedItemId = ""
                m_boolIsDirty = True
                RaiseEvent EnableCutCopyPasteMenuItem(False, False, False)
                RaiseEvent EnableRemoveMenuItem(Nothing)
                RaiseEvent EnableSaveItems(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Method called on change of value in progress period percentage
    ''' </summary>
    ''' <param name="strId"></param>
    ''' <remarks></remarks>
    Public Sub OFS_DoPPCalculations(ByVal strId As String)
        ' Clearing the exceed-warning flag here lets the blur that follows warn about this new
        ' value.
        m_bSupressExceedWarning = False
        If strId.IndexOf("_") <> -1 Then
            'Test for a valid number.
            Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(strId)
            If Not elm Is Nothing Then
                Dim strAmount As String = elm.GetAttribute("value")
                ' An empty percentage is treated as 0.
                If strAmount = "" Then
                    strAmount = "0"
                End If
                Dim valueType As SchedulerPriceableItemType = SchedulerPriceableItemType.Variation
                ' A non-numeric percentage is flagged and not stored.
                If IsNumeric(strAmount) = False Then
                    'Store number, and reformat.
                    elm.DomElement.className = "inpPerWrong"
                    elm.DomElement.title = "Please enter a numeric value between 0 and 100"
                    Exit Sub
                Else
                    ' A negative value is rejected and not stored. A value over 100 is only styled
                    ' as wrong and is still stored, so percentages above 100 are accepted.
                    Dim dblAmount As Double = CDbl(strAmount)
                    'Amended to allow percentages to exceed %100 on 14 Jul 2011
                    If dblAmount < 0 Then
                        elm.DomElement.className = "inpPerWrong"
                        elm.DomElement.title = "Please enter a numeric value greater than 0"
                        Exit Sub
                    ElseIf dblAmount > 100 Then   'Changed from '100' - wrong message display
                        ' Above 100 the tooltip is cleared, because the value is allowed and the
                        ' blur handler asks for confirmation.
                        elm.DomElement.className = "inpPerWrong"
                        elm.DomElement.title = ""
                    Else
                        elm.DomElement.className = "inpPerFocus"
                        elm.DomElement.title = ""
                    End If
                    '--Get the item identifiers
                    Dim arrElmId = Split(strId, "_")
                    Dim intType As Integer
                    Dim strItemKey As String
                    Dim strProgPeriod As String
                    ' Constructions and additional payments are told apart by a "pay" prefix on
                    ' the item key. Ids starting with "var" are variations.
                    If Not strId.StartsWith("var") Then
                        intType = 0
                        strItemKey = arrElmId(0)
                        strProgPeriod = arrElmId(1)
                        If strItemKey.StartsWith("pay") Then
                            valueType = SchedulerPriceableItemType.AdditionalPayment
                        Else
                            valueType = SchedulerPriceableItemType.Construction
                        End If
                    Else
                        intType = 1
                        strItemKey = arrElmId(1)
                        strProgPeriod = arrElmId(2)
                    End If
                    Dim dblCostToDate As Double
                    If intType = 0 Then

                        ' For constructions and payments, the stored and typed percentages are
                        ' compared after rounding to whole numbers. So a stored 25.4 and a typed
                        ' 25 both format to "25" and nothing is updated.
                        If Format(m_objSchedule.ReturnItemPercentageComplete(valueType, strItemKey, strProgPeriod), "0") = Format(dblAmount, "0") Then

                            'nothing has changed so get out before the intensive possibly slow updates
                            Exit Sub
                        End If
                        'set the amount back to zero if the agreed cost is zero

                        If valueType = SchedulerPriceableItemType.Construction Then
                            Dim conItem As Construction = m_objSchedule.Constructions.Item(strItemKey)
                            ' An unpriced construction has no cost to share out. Its cost to date
                            ' is 0 and only the completion flag changes, set when the value
                            ' reaches 100 or more.
                            If conItem.AgreedCost = 0 Then
                                dblCostToDate = 0
                                If dblAmount >= 100 Then
                                    m_objSchedule.SetUnpricedConstructionComplete(strItemKey, strProgPeriod, True)
                                Else
                                    m_objSchedule.SetUnpricedConstructionComplete(strItemKey, strProgPeriod, False)
                                End If
                            Else
                                'Calculate cost to date.
                                dblCostToDate = conItem.AgreedCost * dblAmount / 100

                                ' Cost to date is the agreed cost times the percentage, divided by
                                ' 100. For example, 2000 at 25 gives 500, which is written into
                                ' the matching "_cost" box such as "05_2_cost".
                                m_SSViewMain.HTMLDocument.GetElementById(strId & "_cost").SetAttribute("value", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(dblCostToDate))
                            End If
                        Else
                            ' Additional payments use the same formula with no special case for
                            ' zero, so a zero agreed cost gives 0 cost to date.
                            Dim conItem As Construction = m_objSchedule.AdditionalPayments(strItemKey)
                            'Calculate cost to date.
                            dblCostToDate = conItem.AgreedCost * dblAmount / 100

                            m_SSViewMain.HTMLDocument.GetElementById(strId & "_cost").SetAttribute("value", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(dblCostToDate))
                        End If

                        ' The computed cost is what is stored for the period. The percentage is
                        ' worked out from it whenever it is read back.
                        m_objSchedule.SetItemCostToDate(valueType, strItemKey, strProgPeriod, dblCostToDate)

                    Else
                        Dim dblTestVal As Double = m_objSchedule.ReturnItemPercentageComplete(SchedulerPriceableItemType.Variation, strItemKey, strProgPeriod)

                        ' For variations the stored and typed percentages are compared exactly,
                        ' without rounding.
                        If dblTestVal = dblAmount Then

                            'nothing has changed so get out before the intensive possibly slow updates
                            Exit Sub
                        End If

                        ' The NaN guard sets the cost to 0 if the multiplication gives NaN.
                        dblCostToDate = m_objSchedule.Variations.Item(strItemKey).AgreedCost * dblAmount / 100
                        If Double.IsNaN(dblCostToDate) Then
                            dblCostToDate = 0
                        End If
                        m_objSchedule.SetItemCostToDate(SchedulerPriceableItemType.Variation, strItemKey, strProgPeriod, dblCostToDate)
                        m_SSViewMain.HTMLDocument.GetElementById(strId & "_cost").SetAttribute("value", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(dblCostToDate))
                    End If

                    ' At 100 or more, both the cost cell and the percentage cell get the complete
                    ' styling. Below 100 they get the normal styling.
                    If dblAmount >= 100 Then
                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId).DomElement.className = "tdPPCostToDateComplete"
                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId & "_perc").DomElement.className = "tdPPPerComplete"
                    Else
                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId).DomElement.className = "tdPPCostToDate"
                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId & "_perc").DomElement.className = "tdPPPer"
                    End If
                    'update the ui for the calculations
                    UpdateUICalculationsForPP(strProgPeriod)

                    ' Only a stored change reaches here. The period totals have just been
                    ' refreshed by UpdateUICalculationsForPP.
                    m_boolIsDirty = True
                    RaiseEvent EnableSaveItems(True)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Cost Input"
    ''' <summary>
    ''' Method to focus the current cost box
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub OFS_FocusCostInputBox(ByVal value As String)
        ' Like the tender focus handler, for a cost-to-date box in a period column.
        m_SSViewMain.HTMLDocument.GetElementById(value).DomElement.className = "inpCostFocus"
        RaiseEvent EnableCutCopyPasteMenuItem(False, False, True)
        'Set the global variable.
        If m_strSelectedItemHTMLId <> value Then
            m_strSelectedItemHTMLId = value
            SelectedItem(value)
        End If
    End Sub

    ''' <summary>
    ''' Method to handle the blur of the current cost box
    ''' </summary>
    ''' <param name="strId"></param>
    ''' <remarks></remarks>
    Public Sub OFS_BlurCostInputBox(strId As String)
        ' An empty or non-numeric value is treated as 0, but only for the exceed check. The box is
        ' rewritten from the model further down.
        Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(strId)
        Dim strAmount As String = elm.GetAttribute("value")
        If String.IsNullOrEmpty(strAmount) Then
            strAmount = "0"
        End If
        If IsNumeric(strAmount) = False Then
            strAmount = "0"
        End If
        Dim dblExceed As Double = CDbl(strAmount)

        If strId.IndexOf("_") <> -1 Then
            Dim arrElmId = Split(strId, "_")
            'Test for a valid number.
            Dim valueType As SchedulerPriceableItemType = SchedulerPriceableItemType.Variation
            Dim boolCon As Boolean
            Dim strItemKey As String
            Dim strProgPeriod As String
            ' Cost box ids carry a "_cost" suffix. "05_2_cost" gives item "05" and period "2", and
            ' "var_3_2_cost" gives item "3" and period "2".
            If Not strId.StartsWith("var") Then
                boolCon = True
                strItemKey = arrElmId(0)
                strProgPeriod = arrElmId(1)
                If strItemKey.StartsWith("pay") Then
                    valueType = SchedulerPriceableItemType.AdditionalPayment
                Else
                    valueType = SchedulerPriceableItemType.Construction
                End If
            Else
                boolCon = False
                strItemKey = arrElmId(1)
                strProgPeriod = arrElmId(2)
            End If

            Dim dblAgreed As Double
            If boolCon Then
                If valueType = SchedulerPriceableItemType.Construction Then
                    dblAgreed = m_objSchedule.Constructions.Item(strItemKey).AgreedCost
                Else
                    dblAgreed = m_objSchedule.AdditionalPayments.Item(strItemKey).AgreedCost
                End If

                ' For constructions and payments, a cost above the agreed cost asks for
                ' confirmation, at most once per edited value. Cancel reselects the box and leaves
                ' it styled as wrong.
                If Not m_bSupressExceedWarning AndAlso dblExceed > dblAgreed Then
                    m_bSupressExceedWarning = True

                    Dim frmWarning As New frmExceedWarning
                    If frmWarning.ShowDialog(ParentWindow) = DialogResult.Cancel Then
                        elm.DomElement.select()
                        elm.DomElement.className = "inpCostWrong"
                        Exit Sub
                    End If

                End If

            Else
                dblAgreed = m_objSchedule.Variations.Item(strItemKey).AgreedCost
                If Not m_bSupressExceedWarning Then
                    ' A variation's agreed cost can be negative, so the check follows its sign.
                    ' With an agreed cost of -1000, a cost of -1500 goes beyond it and triggers
                    ' the warning. An agreed cost of 0 never warns.
                    If (dblAgreed > 0 AndAlso dblExceed > dblAgreed) OrElse (dblAgreed < 0 AndAlso dblExceed < dblAgreed) Then
                        m_bSupressExceedWarning = True

                        Dim frmWarning As New frmExceedWarning
                        If frmWarning.ShowDialog(ParentWindow) = DialogResult.Cancel Then
                            elm.DomElement.select()
                            elm.DomElement.className = "inpCostWrong"
                            Exit Sub
                        End If
                    End If
                End If
            End If

            elm.DomElement.className = "inpCost"

            ' The box is rewritten from the model's stored cost to date, so the display shows the
            ' formatted stored value instead of what was typed.
            elm.SetAttribute("value", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(m_objSchedule.ReturnItemCostToDate(strItemKey, strProgPeriod)))

            m_strSelectedItemId = ""
            m_boolIsDirty = True
            RaiseEvent EnableCutCopyPasteMenuItem(False, False, False)
            RaiseEvent EnableRemoveMenuItem(Nothing)
            RaiseEvent EnableSaveItems(True)
        End If
    End Sub

    ''' <summary>
    ''' Method called on change of value in 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_DoCostCalculations(ByVal strId As String)
        ' The exceed-warning flag is cleared for the new value, as in the percentage change
        ' handler.
        m_bSupressExceedWarning = False
        If strId.IndexOf("_") <> -1 Then
            'Test for a valid number.
            Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById(strId)
            If Not elm Is Nothing Then

                Dim strAmount As String = elm.GetAttribute("value")
                ' An empty cost is treated as 0.
                If strAmount = "" Then
                    strAmount = "0"
                End If
                Dim valueType As SchedulerPriceableItemType = SchedulerPriceableItemType.Variation
                ' A non-numeric cost is flagged in the box and not stored.
                If IsNumeric(strAmount) = False Then
                    'Store number, and reformat.
                    elm.DomElement.className = "inpCostWrong"
                    elm.DomElement.title = "Please enter a valid amount"
                    Exit Sub
                Else
                    'Store number, and reformat.
                    Dim dblAmount As Double = CDbl(strAmount)
                    'Get the item identifiers
                    Dim arrElmId = Split(strId, "_")
                    Dim intType As Integer
                    Dim boolCon As Boolean
                    Dim strItemKey As String
                    Dim strProgPeriod As String
                    If Not strId.StartsWith("var") Then
                        boolCon = True
                        strItemKey = arrElmId(0)
                        strProgPeriod = arrElmId(1)
                        If strItemKey.StartsWith("pay") Then
                            valueType = SchedulerPriceableItemType.AdditionalPayment
                        Else
                            valueType = SchedulerPriceableItemType.Construction
                        End If
                    Else
                        boolCon = False
                        strItemKey = arrElmId(1)
                        strProgPeriod = arrElmId(2)
                    End If
                    Dim dblAgreed As Double
                    Dim dblPerComplete As Double
                    If boolCon Then
                        If valueType = SchedulerPriceableItemType.Construction Then
                            dblAgreed = m_objSchedule.Constructions.Item(strItemKey).AgreedCost
                        Else
                            dblAgreed = m_objSchedule.AdditionalPayments.Item(strItemKey).AgreedCost
                        End If

                        ' For constructions and payments, a negative cost is rejected. A cost
                        ' above the agreed cost is only styled as wrong and is still stored.
                        If dblAmount < 0 Then
                            elm.DomElement.className = "inpCostWrong"
                            elm.DomElement.title = "Please enter a numeric value less than the agreed cost"
                            Exit Sub
                        ElseIf dblAmount > dblAgreed Then
                            elm.DomElement.className = "inpCostWrong"
                            elm.DomElement.title = ""

                        Else
                            elm.DomElement.className = "inpCostFocus"
                            elm.DomElement.title = ""
                        End If

                        ' The percentage is the cost over the agreed cost, times 100. For example,
                        ' 500 of 2000 gives 25. An agreed cost of 0 gives NaN or Infinity, which
                        ' is shown as 0.
                        dblPerComplete = dblAmount / dblAgreed * 100
                        If Double.IsNaN(dblPerComplete) OrElse Double.IsInfinity(dblPerComplete) Then
                            dblPerComplete = 0
                        End If
                        ' If the stored cost already equals the typed one, nothing more happens,
                        ' which skips the slower total updates.
                        If m_objSchedule.ReturnItemCostToDate(strItemKey, strProgPeriod) = dblAmount Then
                            Exit Sub
                        End If

                        m_objSchedule.SetItemCostToDate(valueType, strItemKey, strProgPeriod, dblAmount)
                    Else
                        dblAgreed = m_objSchedule.Variations.Item(strItemKey).AgreedCost
                        ' For a negative agreed cost, for example -1000, any positive cost is
                        ' rejected. A cost below -1000 is styled as wrong but still stored, and
                        ' anything from -1000 up to 0 is accepted.
                        If dblAgreed < 0 Then
                            If dblAmount > 0 Then
                                elm.DomElement.className = "inpCostWrong"
                                elm.DomElement.title = "Please enter a numeric value less than the agreed cost"
                                Exit Sub

                            ElseIf dblAmount < dblAgreed Then
                                elm.DomElement.className = "inpCostWrong"
                                elm.DomElement.title = ""
                            Else
                                elm.DomElement.className = "inpCostFocus"
                                elm.DomElement.title = ""
                            End If
                        Else
                            If dblAmount < 0 Then
                                elm.DomElement.className = "inpCostWrong"
                                elm.DomElement.title = "Please enter a numeric value less than the agreed cost"
                                Exit Sub

                            ElseIf dblAmount > dblAgreed Then
                                elm.DomElement.className = "inpCostWrong"
                                elm.DomElement.title = ""
                            Else
                                elm.DomElement.className = "inpCostFocus"
                                elm.DomElement.title = ""
                            End If
                        End If

                        dblPerComplete = dblAmount / dblAgreed * 100
                        ' With an agreed cost of 0 the division gives NaN or Infinity. It is
                        ' shown as 0 percent.
                        If Double.IsNaN(dblPerComplete) OrElse Double.IsInfinity(dblPerComplete) Then
                            dblPerComplete = 0
                        End If

                        ' For variations, the check for no change compares percentages. So a new
                        ' cost with the same percentage as the stored one is not saved.
                        If m_objSchedule.ReturnItemPercentageComplete(SchedulerPriceableItemType.Variation, strItemKey, strProgPeriod) = dblPerComplete Then
                            Exit Sub
                        End If
                        m_objSchedule.SetItemCostToDate(SchedulerPriceableItemType.Variation, strItemKey, strProgPeriod, dblAmount)
                    End If

                    '--Flag that a change has occurred.
                    strId = strId.Replace("_cost", "")

                    ' Removing the "_cost" suffix gives the id of the matching percentage box, so
                    ' "05_2_cost" becomes "05_2", and that box shows the rounded percentage.
                    m_SSViewMain.HTMLDocument.GetElementById(strId).SetAttribute("value", Format(dblPerComplete, "0"))

                    ' An item counts as complete when its cost reaches the agreed cost, judged by
                    ' sign. For example, 2000 of 2000 counts, and so does -1000 of -1000.
                    If (dblAgreed > 0 AndAlso dblAmount >= dblAgreed) OrElse (dblAgreed < 0 AndAlso dblAmount <= dblAgreed) Then

                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId).DomElement.className = "tdPPCostToDateComplete"
                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId & "_perc").DomElement.className = "tdPPPerComplete"
                    Else
                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId).DomElement.className = "tdPPCostToDate"
                        m_SSViewMain.HTMLDocument.GetElementById("td_" & strId & "_perc").DomElement.className = "tdPPPer"
                    End If
                    'update the ui for the calculations
                    'only need to if the total cost to date has changed + 1
                    'which actually looks like a lot
                    UpdateUICalculationsForPP(strProgPeriod)

                    ' Only a stored change reaches here, so the schedule is marked dirty and save
                    ' is enabled.
                    m_boolIsDirty = True
                    RaiseEvent EnableSaveItems(True)
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Updates all the UI content for a progress period 
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub UpdateUICalculationsForPP(value As String)
        ' The two period totals are recalculated from the model and written into the cells
        ' "tdPPTotal_<period>" and "tdTotal_<period>". The same amount due is also written into
        ' the top panel.
        Dim dblTotalCostToDate As Double
        Dim dblTotalAmountDue As Double
        'Total cost for work completed.
        dblTotalCostToDate = m_objSchedule.ReturnTotalCostForWorkCompleted(value)
        'Total amount to pay this progress period.
        dblTotalAmountDue = m_objSchedule.ReturnAmountToPayThisProgressPeriod(value)

        'Update the appropriate totals.
        m_SSViewMain.HTMLDocument.GetElementById("tdPPTotal_" & value).InnerText = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(dblTotalAmountDue)

        ' The top panel's amount due always follows the period that was just edited, whatever
        ' period the navigation select shows.
        m_SSViewTop.AmountDue = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(dblTotalAmountDue)

        m_SSViewMain.HTMLDocument.GetElementById("tdTotal_" & value).InnerText = m_objSchedule.NBSCurrencyString & CostTrackingSpreadSheet.ReturnFormatedNumberAsString(dblTotalCostToDate)


    End Sub

#Region "Variation Dialogs"
    ''' <summary>
    ''' Method to handle the raising of the add variation form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_AddVariation()

        ' Any failure while adding is shown in a plain message box with the exception text.
        Try
            Dim newVar As New frmItemDetailsWithCost

            newVar.SetCurrencySymbol(m_objSchedule.NBSCurrencyString)
            ' A variation is only added when the dialog returns OK and the title is not empty.
            If newVar.ShowDialog(ParentWindow) = DialogResult.OK Then
                'put this in
                Dim variationTitle As String = newVar.txtTitle.Text
                'get a title
                If Not variationTitle = "" Then
                    Dim dblEstimated As Double
                    ' Non-numeric estimated, claimed or agreed values are stored as 0 instead of
                    ' being rejected.
                    If IsNumeric(newVar.txtEstimated.Text) Then
                        dblEstimated = CDbl(newVar.txtEstimated.Text)
                    Else
                        dblEstimated = 0
                    End If

                    Dim dblClaimed As Double
                    If IsNumeric(newVar.txtClaimed.Text) Then
                        dblClaimed = CDbl(newVar.txtClaimed.Text)
                    Else
                        dblClaimed = 0
                    End If

                    Dim dblAgreed As Double
                    If IsNumeric(newVar.txtAgreed.Text) Then
                        dblAgreed = CDbl(newVar.txtAgreed.Text)
                    Else
                        dblAgreed = 0
                    End If

                    'Add to the array.
                    Dim varKey As String = m_objSchedule.ReturnNextVarId

                    ' The new variation's key comes from ReturnNextVarId. That key is what forms
                    ' the "var_<key>_<period>" box ids in the rendered table.
                    Dim objVar As New Variation

                    objVar.Title = variationTitle
                    objVar.Key = varKey
                    objVar.EstimatedCost = dblEstimated
                    objVar.ClaimedCost = dblClaimed
                    objVar.AgreedCost = dblAgreed

                    ' A new variation has no progress details. The table is fully re-rendered and
                    ' the quick-navigation HTML rebuilt, so the new row appears in both.
                    m_objSchedule.Variations.Add(objVar)

                    m_boolIsDirty = True
                    RaiseEvent EnableSaveItems(True)
                    LoadAndDisplayModelFromObject()
                    m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Method to handle the raising of the amend variation form
    ''' </summary>
    ''' <param name="varID"></param>
    ''' <remarks></remarks>
    Public Sub OFS_AmendVariation(ByVal varID As String)

        ' Errors while amending are shown with the exception text.
        Try
            'Create the new variation.
            Dim objVar As Variation = m_objSchedule.Variations.Item(varID)
            If Not objVar Is Nothing Then

                Dim frmAmend As New frmItemDetailsWithCost
                With frmAmend
                    ' The dialog is pre-filled with the current values, with costs converted by
                    ' CStr.
                    .txtTitle.Text = objVar.Title
                    .txtEstimated.Text = CStr(objVar.EstimatedCost)
                    .txtClaimed.Text = CStr(objVar.ClaimedCost)
                    .txtAgreed.Text = CStr(objVar.AgreedCost)
                End With
                If frmAmend.ShowDialog(ParentWindow) = DialogResult.OK Then
                    If frmAmend.txtTitle.Text <> "" Then

                        Dim varTitle As String = frmAmend.txtTitle.Text
                        Dim dblEstimated As Double
                        If IsNumeric(frmAmend.txtEstimated.Text) Then
                            dblEstimated = CDbl(frmAmend.txtEstimated.Text)
                        Else
                            dblEstimated = 0
                        End If

                        Dim dblClaimed As Double
                        If IsNumeric(frmAmend.txtClaimed.Text) Then
                            dblClaimed = CDbl(frmAmend.txtClaimed.Text)
                        Else
                            dblClaimed = 0
                        End If

                        Dim dblAgreed As Double
                        If IsNumeric(frmAmend.txtAgreed.Text) Then
                            dblAgreed = CDbl(frmAmend.txtAgreed.Text)
                        Else
                            dblAgreed = 0
                        End If
                        ' The confirmation only appears when a positive agreed cost is being set
                        ' to 0. Changing a negative agreed cost to 0 skips both the prompt and the
                        ' clean-up.
                        If dblAgreed = 0 AndAlso objVar.AgreedCost > 0 Then
                            If MessageBox.Show("Are you sure you want to set the agreed cost to zero?" & vbNewLine & _
                                                        "All entered costs for this instruction item will be lost.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                Exit Sub
                            Else
                                'remove all the per and costs in the progress periods for the variation
                                Dim _Keys As ArrayList = New ArrayList
                                ' On confirmation, every progress detail for this variation is
                                ' deleted across all periods. The key build, newline trim and
                                ' two-pass removal are the same as in RemoveCurrentProgressPeriod.
                                For Each objProgDetail As ProgressDetail In m_objSchedule.ProgressDetails
                                    If objProgDetail.ItemType = SchedulerPriceableItemType.Variation AndAlso objProgDetail.PriceableItemKey = objVar.Key Then
                                        _Keys.Add(objProgDetail.PriceableItemKey & "_" & objProgDetail.ProgressPeriodKey & vbNewLine)
                                    End If
                                Next
                                For Each key As String In _Keys
                                    m_objSchedule.ProgressDetails.Remove(key.TrimEnd)
                                Next
                            End If
                        End If
                        ' All four fields are overwritten together, and a full re-render then
                        ' recalculates every period column that uses the variation.
                        objVar.Title = varTitle
                        objVar.EstimatedCost = dblEstimated
                        objVar.ClaimedCost = dblClaimed
                        objVar.AgreedCost = dblAgreed

                        m_boolIsDirty = True
                        RaiseEvent EnableSaveItems(True)
                        LoadAndDisplayModelFromObject()
                        m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)

                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "Progress Period Dialogs"

    ''' <summary>
    ''' due to conflict between saving and switching between ppperiods the only thing we now get back from here is the title
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <remarks></remarks>
    Public Sub OFS_AmendPPTitle(ByVal strKey As String)
        ' Only the title of the period with the given key changes. An empty key, or a key with no
        ' period, does nothing.
        If Not String.IsNullOrEmpty(strKey) Then
            Dim objPp As ProgressPeriod = m_objSchedule.ProgressPeriods(strKey)
            If Not objPp Is Nothing Then
                Dim frm As New frmNewProgressPeriod(objPp.Title)
                If frm.ShowDialog(ParentWindow) = DialogResult.OK Then
                    ' The new title from the dialog is stored as it stands. The re-render below
                    ' puts it into the column header and both navigation selects.
                    objPp.Title = frm.NewPPColumnName

                    m_boolIsDirty = True
                    Dim ppnew As ProgressPeriod = m_objSchedule.ProgressPeriods(m_objSchedule.CurrentPPKey)
                    Dim sCurrentPPName As String

                    If Not ppnew Is Nothing Then

                        sCurrentPPName = ppnew.Title
                    End If


                    RaiseEvent EnableSaveItems(True)


                    LoadAndDisplayModelFromObject()

                End If
            End If
        End If
    End Sub
#End Region

#Region "Contract Items"
    ''' <summary>
    ''' This is only acted on for specifier spreadsheets. For other schedules the request is
    ''' ignored.
    ''' </summary>
    Public Sub OFS_RenameConstructionItem(strKey As String)
        If m_objSchedule.isSpecifierSpreadSheet Then
            Dim frm As New frmNewContractItem

            frm.SetCurrencySymbol(m_objSchedule.NBSCurrencyString)

            Dim objCon As Construction = m_objSchedule.Constructions.Item(strKey)

            frm.VisibleKey = objCon.VisibleKey
            frm.Title = objCon.Title
            ' The agreed cost is converted to Decimal for the dialog and converted back when
            ' stored. The dialog is shown without the parent window as owner.
            frm.Cost = CDec(objCon.AgreedCost)
            If frm.ShowDialog = DialogResult.OK Then

                objCon.VisibleKey = frm.VisibleKey
                objCon.Title = frm.Title
                ' The visible key, title and agreed cost are replaced, but Index is kept, so all
                ' progress data keyed by Index stays attached to this item.
                objCon.AgreedCost = frm.Cost
                m_boolIsDirty = True

                RaiseEvent EnableSaveItems(True)
                LoadAndDisplayModelFromObject()
            End If

        End If
    End Sub
#End Region

#Region "Additional Payments"
    ''' <summary>
    ''' handles the add additional payment dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_AddAdditionalPayment()

        ' Any failure shows a fixed warning that the payment could not be created.
        Try
            Dim frmNew As New frmNewAdditionalPayment

            frmNew.SetCurrencySymbol(m_objSchedule.NBSCurrencyString)

            If frmNew.ShowDialog(ParentWindow) = DialogResult.OK Then
                Dim objPayment As New Construction
                Dim payTitle As String = frmNew.PaymentTitle
                ' The payment is only added when it has a title and a numeric cost. Otherwise the
                ' dialog's result is silently dropped.
                If payTitle <> "" AndAlso IsNumeric(frmNew.PaymentCost) Then
                    objPayment.Title = payTitle
                    ' Additional payments are keyed by Index from ReturnNextAddPaymentId. The
                    ' "pay" prefix tests in the id parsing above rely on these keys.
                    objPayment.Index = m_objSchedule.ReturnNextAddPaymentId
                    objPayment.AgreedCost = CDbl(frmNew.PaymentCost)
                    m_boolIsDirty = True
                    RaiseEvent EnableSaveItems(True)
                    m_objSchedule.AdditionalPayments.Add(objPayment)
                    LoadAndDisplayModelFromObject()
                    m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Couldn't create additional payment", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' handles the amend additional payment dialog
    ''' </summary>
    ''' <param name="payID"></param>
    ''' <remarks></remarks>
    Public Sub OFS_AmendAdditionalPayment(ByVal payID As String)

        ' Errors here show the same fixed warning as the add path.
        Try
            'Create the new variation.
            Dim objPayment As Construction = m_objSchedule.AdditionalPayments.Item(payID)
            If Not objPayment Is Nothing Then
                Dim newPayment As New frmNewAdditionalPayment
                newPayment.SetCurrencySymbol(m_objSchedule.NBSCurrencyString)
                With newPayment
                    .txtTitle.Text = objPayment.Title
                    .txtCost.Text = CStr(objPayment.AgreedCost)
                End With

                If newPayment.ShowDialog(ParentWindow) = DialogResult.OK Then
                    ' A blank title or non-numeric cost leaves the payment unchanged.
                    If newPayment.PaymentTitle <> "" AndAlso IsNumeric(newPayment.PaymentCost) Then
                        objPayment.Title = newPayment.PaymentTitle
                        objPayment.AgreedCost = CDbl(newPayment.PaymentCost)

                        m_boolIsDirty = True
                        RaiseEvent EnableSaveItems(True)

                        LoadAndDisplayModelFromObject()
                        m_frmQuickNav.SetHTML(ReturnQuickNavigationHtml)

                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Couldn't create additional payment", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

#End Region

#Region "Add New Progress Period Dialog"

    ''' <summary>
    ''' Method to update the model from the ui - maybe can be used to replace lots of single item calls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateModelFromUI()
        ' This copies the values currently typed in the main table back into the model before a
        ' new period is added. Any exception, including a missing element, is swallowed.
        Try

            ' The period count doubles as the key of the latest period, so this assumes periods
            ' are keyed "1", "2" and so on upward.
            Dim intPPCount As Integer = m_objSchedule.ProgressPeriods.Count

            Dim doc As HtmlDocument = m_SSViewMain.HTMLDocument
            Dim elm As HtmlElement

            For Each con As Construction In m_objSchedule.Constructions
                If Not intPPCount = 0 Then
                    ' With three periods, construction "05" reads the box "05_3_cost", and its
                    ' text is converted with CDbl and stored as the cost to date for period "3".
                    Dim strId As String = con.Index & "_" & intPPCount.ToString & "_cost"
                    elm = doc.GetElementById(strId)
                    If Not elm Is Nothing Then
                        Dim strVal As String = elm.GetAttribute("value")
                        m_objSchedule.SetItemCostToDate(SchedulerPriceableItemType.Construction, con.Index, intPPCount.ToString, CDbl(strVal))
                    End If
                Else
                    ' With no periods, the tender boxes are read instead, so "con_05" sets
                    ' construction "05"'s agreed cost.
                    Dim strId As String = "con_" & con.Index
                    elm = doc.GetElementById(strId)
                    ' GetAttribute returns a string that is converted implicitly to Double here. A
                    ' blank or non-numeric value throws and ends the whole update.
                    Dim dblVal As Double = elm.GetAttribute("value")
                    con.AgreedCost = dblVal

                End If

            Next

            If Not intPPCount = 0 Then
                For Each var As Variation In m_objSchedule.Variations
                    ' Only variations with a positive agreed cost are read back. Others keep their
                    ' stored cost.
                    If var.AgreedCost > 0 Then
                        Dim strId As String = "var_" & var.Key & "_" & intPPCount.ToString & "_cost"
                        elm = doc.GetElementById(strId)
                        If Not elm Is Nothing Then


                            Dim strVal As String = elm.GetAttribute("value")
                            m_objSchedule.SetItemCostToDate(SchedulerPriceableItemType.Variation, var.Key, intPPCount.ToString, CDbl(strVal))
                        End If
                    End If
                Next
            End If
            ' In tender mode the provisional sums value is also read back, from the "con_PS" box.
            If intPPCount = 0 Then
                elm = doc.GetElementById("con_PS")
                Dim dblVal As Double = elm.GetAttribute("value")
                m_objSchedule.ProvisionalSumsContractCost = dblVal

            End If

        Catch ex As System.NullReferenceException
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Raises the add new progress dialog and calls the add method
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_AddProgressPeriod()

        'If this is the first progress period, alert the user if there are unpriced
        'construction items in the list.
        UpdateModelFromUI()
        ' UpdateModelFromUI has already run, so the checks below see the values typed on screen.
        ' Before the first period, every construction with a zero agreed cost is listed for the
        ' user.
        If m_objSchedule.ProgressPeriods.Count = 0 Then
            Dim oList As New ArrayList
            Dim boolHasUnpriced As Boolean = False
            For Each objCon As Construction In m_objSchedule.Constructions
                If objCon.AgreedCost = 0 Then
                    ' The "00" and "PS" rows are listed with three leading tabs and no index, and
                    ' only for non-specifier spreadsheets. Other unpriced rows are listed as
                    ' "<index> <title>".
                    If objCon.Index = "00" OrElse objCon.Index = "PS" Then
                        If Not m_objSchedule.isSpecifierSpreadSheet Then
                            oList.Add(vbTab & vbTab & vbTab & objCon.Title)
                        End If
                    Else
                        oList.Add(objCon.Index & " " & objCon.Title)
                    End If
                End If
            Next

            ' The list is sorted as plain strings, so the tab-prefixed rows sort ahead of the
            ' indexed ones.
            oList.Sort()

            If oList.Count > 0 Then
                Dim frmUnpriced As New frmUnpricedConstructions
                '--Can a message appear greyed out on the screen to prevent an overwhelming list ??
                If m_objSchedule.isSpecifierSpreadSheet Then
                    frmUnpriced.NotConstructions = True
                End If
                frmUnpriced.SetUnpricedConstructions(oList)

                ' Cancelling the unpriced-items dialog stops the new period from being created.
                If frmUnpriced.ShowDialog(ParentWindow) = DialogResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If

        Dim frmNewPP As New frmNewProgressPeriod()
        ' Nothing is added unless the dialog returns OK with a non-empty title.
        If frmNewPP.ShowDialog(ParentWindow) = DialogResult.OK Then

            'Check that a valid title has been given.
            Dim strTitle As String = frmNewPP.NewPPColumnName

            If strTitle <> "" Then

                'Add array element.
                Dim ppKey As String = m_objSchedule.ReturnNextPPId

                ' The new period's key comes from ReturnNextPPId and is also used as the period
                ' part of every box id for the new column.
                Dim objPp As New ProgressPeriod()
                objPp.Index = ppKey
                objPp.Title = strTitle


                m_objSchedule.ProgressPeriods.Add(objPp)

                Dim objPPCur As ProgressPeriod

                For Each objItem As Construction In m_objSchedule.Constructions
                    'add the defaults
                    With m_objSchedule

                        ' From the second period on, each construction carries forward its
                        ' previous value. With a new key "3", the cost to date or completion flag
                        ' of period "2" is copied into period "3". In the first period, everything
                        ' starts at 0 or incomplete.
                        If m_objSchedule.ProgressPeriods.Count > 1 Then
                            If objItem.AgreedCost = 0 Then
                                .SetUnpricedConstructionComplete(objItem.Index, ppKey, _
                                                                 .ReturnIsUnpricedConstructionComplete(objItem.Index, CStr(CDbl(ppKey) - 1), False))
                            Else
                                .SetItemCostToDate(SchedulerPriceableItemType.Construction, objItem.Index, ppKey, _
                                                   .ReturnItemCostToDate(objItem.Index, CStr(CDbl(ppKey) - 1), False))
                            End If

                        Else
                            If objItem.AgreedCost = 0 Then

                                .SetUnpricedConstructionComplete(objItem.Index, ppKey, False)
                            Else
                                .SetItemCostToDate(SchedulerPriceableItemType.Construction, objItem.Index, ppKey, 0)
                            End If
                        End If
                    End With


                Next

                ' Variations carry their costs forward in the same way, using the key from the
                ' period before.
                For Each objItem As Variation In m_objSchedule.Variations
                    'add the defaults
                    With m_objSchedule

                        If m_objSchedule.ProgressPeriods.Count > 1 Then

                            .SetItemCostToDate(SchedulerPriceableItemType.Variation, objItem.Key, ppKey, _
                                               .ReturnItemCostToDate(objItem.Key, CStr(CDbl(ppKey) - 1), False))

                        Else
                            .SetItemCostToDate(SchedulerPriceableItemType.Variation, objItem.Key, ppKey, 0)

                        End If

                    End With

                Next

                ' Additional payments carry forward in the same way as variations, keyed by Index.
                For Each objItem As Construction In m_objSchedule.AdditionalPayments
                    'add the defaults
                    With m_objSchedule

                        If m_objSchedule.ProgressPeriods.Count > 1 Then

                            .SetItemCostToDate(SchedulerPriceableItemType.AdditionalPayment, objItem.Index, ppKey, _
                                               .ReturnItemCostToDate(objItem.Index, CStr(CDbl(ppKey) - 1), False))

                        Else
                            .SetItemCostToDate(SchedulerPriceableItemType.AdditionalPayment, objItem.Index, ppKey, 0)

                        End If

                    End With

                Next

                ' The new period is saved only when the user saves. Here the schedule is marked
                ' dirty and re-rendered.
                m_boolIsDirty = True
                Dim pp As ProgressPeriod = m_objSchedule.ProgressPeriods(m_objSchedule.CurrentPPKey)
                Dim sCurrentPPName As String

                If Not pp Is Nothing Then

                    sCurrentPPName = pp.Title
                End If
                RaiseEvent EnableSaveItems(True)
                LoadAndDisplayModelFromObject()
                ' The main view resizes after the re-render, because the new period adds a column.
                m_SSViewMain.Resize()
            End If
        End If

    End Sub

#End Region

#Region "Other Javascript methods called from screen"
    ''' <summary>
    ''' Page script reports the selected text. It is remembered for cut, copy and paste, and all
    ''' three menu items are enabled.
    ''' </summary>
    Public Sub OFS_TextSelected(ByVal strSelected As String)
        'enable the cut and copy menu items
        m_strSelectedText = strSelected
        RaiseEvent EnableCutCopyPasteMenuItem(True, True, True)

    End Sub

    ''' <summary>
    ''' Page script reports a right-click with the element id, whether the click was in the current
    ''' period, and the page coordinates as strings.
    ''' </summary>
    Public Sub OFS_RightClick(strId As String, boolCurrentPP As Boolean, _
                              strXCoord As String, strYCoord As String)

        ' The first part of the id selects the item type and the second part is its key. For
        ' example, "var_3_2" gives type "var" and key "3".
        Dim arrMessage() As String = strId.Split("_"c)
        Dim strTitle As String = ""
        Dim strCurrentPPTitle As String = ""
        ' The current period's title is passed on only when the click was in the current period's
        ' column. Otherwise it stays "".
        If boolCurrentPP Then
            Dim objPP = m_objSchedule.ProgressPeriods.Item(m_objSchedule.CurrentPPKey)
            If Not objPP Is Nothing Then strCurrentPPTitle = objPP.Title
        End If

        Select Case arrMessage(0)
            Case "con"
                Dim strPPTitle As String = ""
                If m_objSchedule.isSpecifierSpreadSheet Then
                    If m_objSchedule.ProgressPeriods.Count > 0 Then
                    End If
                End If

                ' For constructions, the event carries an empty title. The coordinates are
                ' converted with CInt, so non-numeric strings throw.
                RaiseEvent HandleRightMouseClick(SchedulerPriceableItemType.Construction, arrMessage(1), strTitle, strCurrentPPTitle, New Point(CInt(strXCoord), CInt(strYCoord)), m_objSchedule.isSpecifierSpreadSheet)
            Case "var"
                Dim objVar As Variation = m_objSchedule.Variations(arrMessage(1))
                If Not objVar Is Nothing Then

                    strTitle = objVar.Title
                End If
                RaiseEvent HandleRightMouseClick(SchedulerPriceableItemType.Variation, arrMessage(1), strTitle, strCurrentPPTitle, New Point(CInt(strXCoord), CInt(strYCoord)), m_objSchedule.isSpecifierSpreadSheet)
            Case "pay"
                ' Additional payments are looked up by key in their own collection. A missing one
                ' still raises the event, with an empty title.
                Dim objPayment As Construction = m_objSchedule.AdditionalPayments(arrMessage(1))
                If Not objPayment Is Nothing Then
                    strTitle = objPayment.Title
                End If
                RaiseEvent HandleRightMouseClick(SchedulerPriceableItemType.AdditionalPayment, arrMessage(1), strTitle, strCurrentPPTitle, New Point(CInt(strXCoord), CInt(strYCoord)), m_objSchedule.isSpecifierSpreadSheet)

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' search method for the vbScript
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property PPCount() As Integer
        Get
            ' Returns the number of periods, or -1 if the model or its collection cannot be read.
            Try
                Return m_objSchedule.ProgressPeriods.Count
            Catch ex As Exception
                Return -1
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Navigation select change
    ''' </summary>
    ''' <param name="strFilterOption"></param>
    ''' <remarks></remarks>
    Public Sub OFS_NavigationSelectChanged(strFilterOption As String)
        ' The whole display is re-rendered for the chosen filter, where "-" means all periods.
        LoadAndDisplayModelFromObject(strFilterOption)
        'set the printing variable if the current pp is selected
        Try
            If strFilterOption <> "-" Then
                ' The chosen period is saved for printing. "-" and any value that CInt cannot
                ' convert both store 0.
                My.Settings.Print_SelectedPP = CInt(strFilterOption)
            Else
                My.Settings.Print_SelectedPP = 0
            End If
        Catch ex As Exception
            My.Settings.Print_SelectedPP = 0
        End Try
    End Sub

    ''' <summary>
    ''' Method to handle the raising of the add contract item dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OFS_AddContractItem()
        ' The new contract item is added at the end of the constructions. The dialog is shown
        ' without the parent window as owner.
        Dim frm As New frmNewContractItem
        frm.SetCurrencySymbol(m_objSchedule.NBSCurrencyString)
        If frm.ShowDialog() = DialogResult.OK Then

            Dim _newKey As String
            Dim objItem As New Construction

            ' The new key is the last item's Index plus one, padded to two digits, so "07" gives
            ' "08". If the last item is "PS", ReturnNextContractKey returns "", and the key falls
            ' back to "01".
            _newKey = ReturnNextContractKey(m_objSchedule.Constructions.LastItem.Index)
            If String.IsNullOrEmpty(_newKey) Then
                _newKey = "01"
            End If

            objItem.Index = _newKey
            objItem.VisibleKey = frm.VisibleKey
            objItem.Title = frm.Title
            objItem.AgreedCost = CDbl(frm.Cost)
            m_objSchedule.Constructions.Add(objItem)

            ' After the re-render, focus goes to the add link so the user can add another item
            ' straight away.
            LoadAndDisplayModelFromObject()

            m_SSViewMain.HTMLDocument.GetElementById("aAddContractItem").Focus()

            m_boolIsDirty = True
            RaiseEvent EnableSaveItems(True)

        End If
    End Sub

    ''' <summary>
    ''' method to handle row mouse over
    ''' </summary>
    ''' <param name="strId"></param>
    '''<remarks></remarks>
    Public Sub OFS_RowMouseOver(strId As String)
        ' Errors while highlighting are swallowed. Both changes only happen when the inline
        ' toolbar setting is on.
        Try
            'display the options panel if they want it
            If My.Settings.DISPLAY_INLINE_TOOLBAR Then

                ' The row's move and remove toolbar is found by the id "divMoveorRemove<key>" and
                ' shown.
                Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById("divMoveorRemove" & strId)
                If Not elm Is Nothing AndAlso Not elm.DomElement Is Nothing Then
                    'No idea why this works, but it does!
                    elm.Style = "display:inline;"
                End If

                ' The row with id "tr_con_<key>" gets the hover background. OFS_RowMouseOut puts
                ' back the white background.
                elm = m_SSViewMain.HTMLDocument.GetElementById("tr_con_" & strId)
                If Not elm Is Nothing AndAlso Not elm.DomElement Is Nothing Then
                    'Stupid backwards logic, eh?
                    elm.Style = "background-color:#FDF0C8;"
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' method to handle row mouse out
    ''' </summary>
    ''' <param name="strId"></param>
    ''' <remarks></remarks>
    Public Sub OFS_RowMouseOut(strId As String)
        ' This reverses OFS_RowMouseOver, hiding the toolbar and restoring the white background,
        ' under the same setting.
        If My.Settings.DISPLAY_INLINE_TOOLBAR Then
            Dim elm As HtmlElement = m_SSViewMain.HTMLDocument.GetElementById("divMoveorRemove" & strId)
            If Not elm Is Nothing AndAlso Not elm.DomElement Is Nothing Then
                'No idea why this works, but it does!
                elm.Style = "display:none;"
            End If

            elm = m_SSViewMain.HTMLDocument.GetElementById("tr_con_" & strId)
            If Not elm Is Nothing AndAlso Not elm.DomElement Is Nothing Then
                'Stupid backwards logic, eh?
                elm.Style = "background-color:#FFFFFF;"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Method to return the number 1 greater than the string passed in - strKey
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReturnNextContractKey(ByVal strKey As String) As String

        ' Worked example: "09" gives 10, formatted "10", and "99" gives "100". "PS" gives "".
        ' Convert.ToInt32 throws for any other non-numeric key.
        If Not strKey.Equals("PS") Then

            Dim intKey = Convert.ToInt32(strKey)
            intKey = intKey + 1
            Return intKey.ToString("D2")

        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Method to return the number 1 less than the string passed in -strKey
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReturnPreviousContractKey(ByVal strKey As String) As String
        ' Worked example: "05" gives "04", and "00" gives -1, formatted "-01". "PS" gives "".
        If Not strKey.Equals("PS") Then

            Dim intKey = Convert.ToInt32(strKey)
            intKey = intKey - 1
            Return intKey.ToString("D2")

        Else
            Return String.Empty
        End If
    End Function


    ''' <summary>
    ''' Moving an item swaps the visible key, title and agreed cost with the item above. Each item
    ''' keeps its Index, so progress data keyed by Index stays with the position.
    ''' </summary>
    Public Sub OFS_MoveContractItemUp(strContractItemToMove As String)
        ' A non-zero count converts to True, so an empty collection does nothing.
        If m_objSchedule.Constructions.Count Then
            Dim objItemToMove As Construction = m_objSchedule.Constructions.Item(strContractItemToMove)
            Dim _index As Integer

            _index = m_objSchedule.Constructions.IndexOf(objItemToMove)
            _index = _index - 1

            ' An item cannot move above a "PS" row.
            If Not m_objSchedule.Constructions.Item(_index) Is Nothing AndAlso Not m_objSchedule.Constructions.Item(_index).Index.Equals("PS") Then
                Dim objItemToAdd As Construction = m_objSchedule.Constructions.Item(_index)

                ' A clone holds the neighbour's values while the two items overwrite each other's
                ' fields.
                Dim objTemp As Construction = objItemToAdd.Clone
                objItemToAdd.VisibleKey = objItemToMove.VisibleKey
                objItemToAdd.Title = objItemToMove.Title
                objItemToAdd.AgreedCost = objItemToMove.AgreedCost

                objItemToMove.VisibleKey = objTemp.VisibleKey
                objItemToMove.Title = objTemp.Title
                objItemToMove.AgreedCost = objTemp.AgreedCost

                LoadAndDisplayModelFromObject()
                m_boolIsDirty = True
                RaiseEvent EnableSaveItems(True)
            End If


        End If
    End Sub

    ''' <summary>
    ''' The same swap as OFS_MoveContractItemUp, with the item below.
    ''' </summary>
    Public Sub OFS_MoveContractItemDown(strContractItemToMove As String)
        If m_objSchedule.Constructions.Count Then
            Dim objItemToMove As Construction = m_objSchedule.Constructions.Item(strContractItemToMove)
            Dim _index As Integer

            _index = m_objSchedule.Constructions.IndexOf(objItemToMove)
            _index = _index + 1

            ' The swap is skipped when the item is already last.
            If m_objSchedule.Constructions.Count > _index Then
                Dim objItemToAdd As Construction = m_objSchedule.Constructions.Item(_index)

                Dim objTemp As Construction = objItemToAdd.Clone
                objItemToAdd.VisibleKey = objItemToMove.VisibleKey
                objItemToAdd.Title = objItemToMove.Title
                objItemToAdd.AgreedCost = objItemToMove.AgreedCost

                objItemToMove.VisibleKey = objTemp.VisibleKey
                objItemToMove.Title = objTemp.Title
                objItemToMove.AgreedCost = objTemp.AgreedCost

                LoadAndDisplayModelFromObject()
                m_boolIsDirty = True
                RaiseEvent EnableSaveItems(True)

            End If


        End If
    End Sub

    ''' <summary>
    ''' The item is removed after a Yes, and its progress details are not touched here. The prompt
    ''' uses the application's product name, not the title setting used elsewhere.
    ''' </summary>
    Public Sub OFS_DeleteContractItem(strContractItemToDelete As String)
        If MessageBox.Show("Are you sure you wish to delete this item?", My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
            Dim objItemToDelete As Construction = m_objSchedule.Constructions.Item(strContractItemToDelete)
            ' The item is removed by object reference, after being looked up by its key.
            m_objSchedule.Constructions.Remove(objItemToDelete)

            LoadAndDisplayModelFromObject()
            m_boolIsDirty = True
            RaiseEvent EnableSaveItems(True)

        End If

    End Sub

#End Region

#End Region

#Region "Public events"
    ''' <summary>
    ''' Raised with the original schedule location when the user asks to view it.
    ''' </summary>
    Public Event ViewScheduleOfWork(ByVal strFileLocation As String)
    ''' <summary>
    ''' True once at least one progress period exists.
    ''' </summary>
    Public Event EnableInsertMenuItems(ByVal boolEnable As Boolean)
    Public Event EnableViewScheduleMenuItem(ByVal boolEnable As Boolean)
    ''' <summary>
    ''' raised when to enable the remove menu item
    ''' </summary>
    ''' <param name="strItemTitle">the name of the item so we can pass it to the message/menu</param>
    ''' <remarks></remarks>
    Public Event EnableRemoveMenuItem(ByVal strItemTitle As String)
    ''' <summary>
    ''' Carries the current period's title, or an empty string or Nothing, so the host can label or
    ''' disable its remove-period menu.
    ''' </summary>
    Public Event EnableRemovePPMenu(ByVal strPPTitle As String)
    ''' <summary>
    ''' The three flags enable cut, copy and paste. Focus enables paste only, a text selection
    ''' enables all three, and blur disables all three.
    ''' </summary>
    Public Event EnableCutCopyPasteMenuItem(ByVal boolCut As Boolean, ByVal boolCopy As Boolean, ByVal boolPaste As Boolean)
    ''' <summary>
    ''' Raised as True by every edit and as False after a save.
    ''' </summary>
    Public Event EnableSaveItems(ByVal boolEnable As Boolean)
    ''' <summary>
    ''' Carries the item type, key, title, current period title, click point and specifier flag, so
    ''' the host can build its context menu.
    ''' </summary>
    Public Event HandleRightMouseClick(ByVal objItemType As SchedulerPriceableItemType, ByVal strId As String, ByVal strTitle As String, ByVal strPPTitle As String, ByVal location As Point, ByVal bIsSpecificationSpreadsheet As Boolean)
#End Region

#Region "Off Screen Rendering"
    ''' <summary>
    ''' Timer for off screen rendering of spreadsheet
    ''' </summary>
    Private WithEvents m_tmrStartUp As Timer
    ''' <summary>
    ''' Boolean flag to indicate whether or not to suppress warning message
    ''' </summary>
    Private m_bSupressExceedWarning As Boolean = False
#End Region

End Class
