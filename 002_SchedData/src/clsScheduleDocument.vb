Imports System.Xml
Imports Desaware.StorageTools.dwStg

''' <summary>
''' This is a class which mirrors the functionality of QUAVOVEXDocument specifically
''' so that its xml representation can be used to fill in the sidebar styles. 
''' This is more reliable than attempting to reconstruct from the printable forms
''' in the RefSpecRoot. Maybe.
''' </summary>
''' <remarks></remarks>
Public Class clsScheduleDocument
    Implements IDisposable
    Implements iQUAVOVEXDocument

    Private m_strFilename As String
    Private m_objFileAccessor As clsFileAccessor
    Private m_objPrintStyleSheets As Dictionary(Of String, clsPrintStyleSheet)
    Private m_objRefSpec As clsRefSpec
    ' The list of headings in the outline, in document order. 
    ' This provides a quick way of generating the outline structure a lot quicker than
    ' reading folders from the file.
    Private m_dictHeadings As Dictionary(Of String, SDHeading)

    ''' <summary>
    ''' Distinct trade names, in the order they are first met. Names are compared exactly, so case
    ''' differences count as separate trades.
    ''' </summary>
    Private m_lstTrades As List(Of String)

    ''' <summary>
    ''' This storage holds two streams, RefSpec and ScheduleOfWork. The load and save code expects
    ''' both.
    ''' </summary>
    Private Const PRINT_SETTINGS_PATH As String = "Schedules/default/PrintSettings"

    ' Initialise this object with the full raw schedule document from the document
    ' instead of by reading from the file
    Public Sub New(ByVal strFileName As String, ByVal xmlRawSchedule As XmlDocument)
        m_strFilename = strFileName
        ' This is used to access the structured storage.
        ' It strives to release the .bak files as soon as they are no longer needed
        m_objFileAccessor = New clsFileAccessor(strFileName)
        m_objFileAccessor.CleanUp()
        ' Print style sheets are held as member variables because they have to persist
        LoadPrintStyleSheets()
        m_objFileAccessor.CleanUp()
        m_objFileAccessor.Dispose()
        m_objFileAccessor = Nothing
        GC.Collect()

        ' RefSpec
        m_objRefSpec = New clsRefSpec(xmlRawSchedule.SelectSingleNode("//RefSpecRoot/Specification"))

        ' Headings
        m_dictHeadings = New Dictionary(Of String, SDHeading)

        Dim objHeading As SDHeading
        Dim xmlNode As XmlElement
        Dim xmlAttribute As XmlNode

        ' This path is relative to the document node, so Outline must be the document element
        ' here. The file constructor uses Root/Outline/Heading instead.
        For Each xmlNode In xmlRawSchedule.SelectNodes("Outline/Heading")
            objHeading = New SDHeading(xmlNode)
            ' A repeated heading ID throws here.
            m_dictHeadings.Add(objHeading.ID, objHeading)
        Next

        m_lstTrades = New List(Of String)

        For Each xmlAttribute In xmlRawSchedule.SelectNodes("//WorkItem/@Trade")
            If Not m_lstTrades.Contains(xmlAttribute.InnerText) Then
                m_lstTrades.Add(xmlAttribute.InnerText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates a new schedule document - default constructor
    ''' </summary>
    ''' <param name="strFileName">Name of file to read</param>
    ''' <param name="bDeep">A boolean which, if TRUE, causes all nodes to be read and built. If False an abridged form is used.</param>
    ''' <remarks>
    ''' Unlike the full schedule document, much of this is missing and needs to be done on the fly. For example, when constructing
    ''' sections for the reference spec, we need to
    '''   * call the section folder
    '''   * the section folder contains a list of folders (sub-sections)
    '''   * each sub-section folder contains a list of clauses
    ''' What makes this slightly more complicated is that the sub-sections are extracted from the document (via the clauses)
    ''' 
    ''' </remarks>
    Public Sub New(ByVal strFilename As String, Optional ByVal bDeep As Boolean = True)
        m_strFilename = strFilename
        ' This accessor stays open until Dispose.
        m_objFileAccessor = New clsFileAccessor(strFilename)

        'The print settings should be loaded for the new format file
        LoadPrintStyleSheets()

        ' The schedule structure is held lightly here for fast display of the schedule outline only.

        Dim xmlString As String
        Dim xmlDoc As New XmlDocument

        ' Schedule heading structure
        m_dictHeadings = New Dictionary(Of String, SDHeading)

        ' An empty stream leaves the headings empty and Trades as Nothing.
        xmlString = m_objFileAccessor.StreamLoad("Schedules/default", "SchedulePropertiesXML")
        m_objFileAccessor.CleanUp()

        Dim objHeading As SDHeading

        If xmlString <> "" Then
            xmlDoc.LoadXml(xmlString)

            ' Each Construction element is filled from the ConstructionStore stream named by its
            ' ID.
            If bDeep Then
                ' And read in the constructions in outline order
                ' That's required for clause text retrieval on the fly
                ' such as in merge
                Dim xmlConstruction As String = ""
                Dim xmlTemp As XmlElement = xmlDoc.CreateElement("Tmp")
                For Each xmlNode As XmlElement In xmlDoc.SelectNodes("//Construction")
                    xmlConstruction = m_objFileAccessor.StreamLoad("Schedules/default/ConstructionStore", xmlNode.GetAttribute("ID"))
                    m_objFileAccessor.CleanUp()
                    ' The stored stream must hold one root element. Only that element's children
                    ' are copied, so its own attributes are not carried over, and an empty stream
                    ' fails on FirstChild.
                    xmlTemp.InnerXml = xmlConstruction
                    xmlNode.InnerXml = xmlTemp.FirstChild.InnerXml
                    xmlConstruction = ""
                Next
            End If

            ' Headings are built after the constructions are filled, so each SDHeading is created
            ' from the expanded nodes.
            For Each xmlNode As XmlElement In xmlDoc.SelectNodes("Root/Outline/Heading")
                objHeading = New SDHeading(xmlNode)
                m_dictHeadings.Add(objHeading.ID, objHeading)
            Next

            'get List of Trades
            m_lstTrades = New List(Of String)

            Dim xmlAttribute As XmlNode
            For Each xmlAttribute In xmlDoc.SelectNodes("//WorkItem/@Trade")
                If Not m_lstTrades.Contains(xmlAttribute.InnerText) Then
                    m_lstTrades.Add(xmlAttribute.InnerText)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' This rebuilds the spec, headings and trades from a raw schedule, leaving the print style
    ''' sheets as they were.
    ''' </summary>
    Public Sub Reload(ByVal xmlRawSchedule As XmlDocument)
        m_objRefSpec = New clsRefSpec(xmlRawSchedule.SelectSingleNode("//RefSpecRoot/Specification"))

        ' Headings
        m_dictHeadings = New Dictionary(Of String, SDHeading)

        Dim objHeading As SDHeading
        Dim xmlNode As XmlElement
        Dim xmlAttribute As XmlNode

        For Each xmlNode In xmlRawSchedule.SelectNodes("Outline/Heading")
            objHeading = New SDHeading(xmlNode)
            m_dictHeadings.Add(objHeading.ID, objHeading)
        Next

        m_lstTrades = New List(Of String)

        For Each xmlAttribute In xmlRawSchedule.SelectNodes("//WorkItem/@Trade")
            If Not m_lstTrades.Contains(xmlAttribute.InnerText) Then
                m_lstTrades.Add(xmlAttribute.InnerText)
            End If
        Next
    End Sub


    Public ReadOnly Property FileName() As String Implements iQUAVOVEXDocument.FileName
        Get
            Return m_strFilename
        End Get
    End Property

    Public ReadOnly Property documentType() As iQUAVOVEXDocument.QUAVOVEXDocumentType Implements iQUAVOVEXDocument.documentType
        Get
            Return iQUAVOVEXDocument.QUAVOVEXDocumentType.Schedule
        End Get
    End Property

    Private Sub LoadPrintStyleSheets()
        ' Load in the shared print style sheets - these have to persist because s/sheet
        ' versions are needed by the view, and they're used much like an object, not purely stored data
        ' THESE ARE USED AT DESIGN TIME FOR THE BROWSER
        m_objPrintStyleSheets = New Dictionary(Of String, clsPrintStyleSheet)

        ' 2.0 and above QUAVOVEX has a key that stores print settings, so create this if needed
        ' then migrate 1.0.8 printsettings to schedule
        If Not m_objFileAccessor.StoreExists(PRINT_SETTINGS_PATH) Then
            m_objFileAccessor.CleanUp()
            UpgradePrinting()
        Else
            m_objFileAccessor.CleanUp()
        End If

        ' This is a check for wild migrations (i.e. an early schedule migration to 2.0 which is then migrated
        ' to 1.0.8) in which case the print settings will also be migrated to 1.0.8
        ' which will get rid of the new new print settings
        If Not m_objFileAccessor.StreamExists(PRINT_SETTINGS_PATH, "ScheduleOfWork") Then
            m_objFileAccessor.CleanUp()
            UpgradePrinting()
        End If
        m_objFileAccessor.CleanUp()

        If Not m_objFileAccessor.StreamExists(PRINT_SETTINGS_PATH, "RefSpec") Then
            m_objFileAccessor.CleanUp()
            UpgradePrinting()
        End If
        m_objFileAccessor.CleanUp()

        Dim sSchedOfWorkSheet, sRefSpecStyleSheet As clsPrintStyleSheet
        Dim strVersion As String

        Dim xmlDoc As New XmlDocument
        ' By this point both streams exist, but each must hold well-formed XML or LoadXml throws.
        xmlDoc.LoadXml(m_objFileAccessor.StreamLoad(PRINT_SETTINGS_PATH, "ScheduleOfWork"))
        m_objFileAccessor.CleanUp()

        sSchedOfWorkSheet = New clsPrintStyleSheet(xmlDoc, "ScheduleOfWork")
        strVersion = ""

        '********************************************
        'This is the new print style sheet for QUAVOVEX 2.0, used to update existing projects
        Dim xmlMasterDoc As New XmlDocument
        ' The MasterDoc resource must contain StyleSheet elements with id ScheduleOfWork and
        ' RefSpec, or GetAttribute is called on Nothing.
        xmlMasterDoc.LoadXml(My.Resources.MasterDoc)
        Dim xmlMasterRefSpec, xmlMasterOfWork, xmlMasterRefSpecLine, xmlMasterOfWorkLine As XmlElement
        Dim masterOfWorkStyle, masterRefSpecStyle As clsPrintStyleElement
        strVersion = xmlDoc.DocumentElement.GetAttribute("version")


        xmlMasterOfWork = xmlMasterDoc.SelectSingleNode("//StyleSheet[@id='ScheduleOfWork']")

        ' Migration
        If strVersion = "" OrElse strVersion < xmlMasterOfWork.GetAttribute("version") Then
            ' add any new styles
            For Each xmlMasterOfWorkLine In xmlMasterDoc.SelectNodes("//StyleSheet[@id='ScheduleOfWork']/Styles/StyleElement")
                ' Styles already in the file are never overwritten. Only master ids the sheet
                ' lacks are added.
                If sSchedOfWorkSheet.GetSelectedStyle(xmlMasterOfWorkLine.GetAttribute("id")) Is Nothing Then
                    masterOfWorkStyle = New clsPrintStyleElement(xmlMasterOfWorkLine)
                    sSchedOfWorkSheet.InsertStyle(masterOfWorkStyle.Name, masterOfWorkStyle)
                End If
            Next
        End If
        ' Add throws on a key that already exists. It works here because the dictionary was
        ' created new at the top of this method.
        m_objPrintStyleSheets.Add("ScheduleOfWork", sSchedOfWorkSheet)

        ''''REFERENCE SPEC''''

        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(m_objFileAccessor.StreamLoad(PRINT_SETTINGS_PATH, "RefSpec"))
        m_objFileAccessor.CleanUp()

        sRefSpecStyleSheet = New clsPrintStyleSheet(xmlDoc, "RefSpec")

        strVersion = xmlDoc.DocumentElement.GetAttribute("version")

        xmlMasterRefSpec = xmlMasterDoc.SelectSingleNode("//StyleSheet[@id='RefSpec']")

        ' Migration
        If strVersion = "" OrElse strVersion < xmlMasterRefSpec.GetAttribute("version") Then
            ' add any new styles
            For Each xmlMasterRefSpecLine In xmlMasterRefSpec.SelectNodes("//StyleSheet[@id='RefSpec']/Styles/StyleElement")
                If sRefSpecStyleSheet.GetSelectedStyle(xmlMasterRefSpecLine.GetAttribute("id")) Is Nothing Then
                    masterRefSpecStyle = New clsPrintStyleElement(xmlMasterRefSpecLine)
                    sRefSpecStyleSheet.InsertStyle(masterRefSpecStyle.Name, masterRefSpecStyle)
                End If
            Next
        End If
        m_objPrintStyleSheets.Add("RefSpec", sRefSpecStyleSheet)

    End Sub

    ''' <summary>
    ''' Both streams are overwritten with either the user's sheets or the defaults, whatever they
    ''' held before.
    ''' </summary>
    Private Sub UpgradePrinting()
        Dim xmlMasterDoc As XmlDocument = GetPrintStyleSheets()

        If Not m_objFileAccessor.StoreExists(PRINT_SETTINGS_PATH) Then
            m_objFileAccessor.CleanUp()
            'Create the folder if it doesn't exist
            m_objFileAccessor.StoreCreate("Schedules/default", "PrintSettings")
            m_objFileAccessor.CleanUp()
        Else
            m_objFileAccessor.CleanUp()
        End If

        Dim xmlElementToStore As XmlElement = xmlMasterDoc.SelectSingleNode("//StyleSheet[@id='RefSpec']")
        m_objFileAccessor.CleanUp()
        m_objFileAccessor.StreamSave(PRINT_SETTINGS_PATH, "RefSpec", xmlElementToStore.OuterXml)
        m_objFileAccessor.CleanUp()


        'Save the master doc to the file
        xmlElementToStore = xmlMasterDoc.SelectSingleNode("//StyleSheet[@id='ScheduleOfWork']")
        m_objFileAccessor.StreamSave(PRINT_SETTINGS_PATH, "ScheduleOfWork", xmlElementToStore.OuterXml)
        m_objFileAccessor.CleanUp()
    End Sub

    ''' <summary>
    ''' Any failure falls back to the MasterDoc resource. That includes a missing registry key,
    ''' which leaves regKey as Nothing, and an unreadable settings file.
    ''' </summary>
    Public Function GetPrintStyleSheets() As XmlDocument
        Try
            'We need the master doc no matter what we do, either for a new project
            'or to update an old project
            Dim xmlMasterDoc As New XmlDocument

            'Try to get the user settings from the registry. If they exist, then the user has altered their
            'settings. we use their settings to update all projects, so they show up in projects created previously.
            'If they don't exist, then it is a new user/computer, and we should use the default style sheets,
            'so new projects are as expected.

            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEXScheduler\UserSettings", _
                False)

            Dim strDoc As String = regKey.GetValue("OfficePrintSettings", "")


            ' A missing value gives an empty path. FileExists returns False for it, so the
            ' defaults are used.
            If My.Computer.FileSystem.FileExists(strDoc) Then
                'There exist user settings!
                Dim xmlUserSettings As New XmlDocument

                Dim xmlNewPrintDoc As New XmlDocument

                xmlUserSettings.Load(strDoc)

                xmlNewPrintDoc.LoadXml(My.Resources.MasterDoc)

                'Check that the user settings is not empty of style sheets, if it is then copy in the default new ones
                If xmlUserSettings.SelectSingleNode("//StyleSheet[@id='RefSpec']") Is Nothing Then
                    Dim xmlRefSpec As XmlElement = xmlUserSettings.ImportNode(xmlNewPrintDoc.SelectSingleNode("//StyleSheet[@id='RefSpec']"), True)

                    ' The user file must have a PrintSettings element. Otherwise AppendChild
                    ' throws and the catch returns the defaults, discarding the user file.
                    xmlUserSettings.SelectSingleNode("//PrintSettings").AppendChild(xmlRefSpec)
                End If

                If xmlUserSettings.SelectSingleNode("//StyleSheet[@id='ScheduleOfWork']") Is Nothing Then
                    Dim xmlSOW As XmlElement = xmlUserSettings.ImportNode(xmlNewPrintDoc.SelectSingleNode("//StyleSheet[@id='ScheduleOfWork']"), True)

                    xmlUserSettings.SelectSingleNode("//PrintSettings").AppendChild(xmlSOW)
                End If

                'Return this document
                Return xmlUserSettings
            Else
                'No user settings - so this is a new computer/user.
                xmlMasterDoc.LoadXml(My.Resources.MasterDoc)
                Return xmlMasterDoc
            End If

        Catch ex As Exception
            Dim xmlMasterDoc As New XmlDocument
            xmlMasterDoc.LoadXml(My.Resources.MasterDoc)
            Return xmlMasterDoc
        Finally

        End Try
    End Function

    ''' <summary>
    ''' This only replaces the sheet in memory. Nothing reaches the file until
    ''' SavePrintSettingsToFile is called.
    ''' </summary>
    Public Sub SavePrintSettings(ByVal sStyleSheet As clsPrintStyleSheet) Implements iQUAVOVEXDocument.SavePrintSettings
        ReplaceNamedPrintStyleSheet(sStyleSheet.SheetName, sStyleSheet)
    End Sub

    ''' <summary>
    ''' This needs to be used to save print settings to the file, otherwise the construction and style settings will be lost
    ''' so make sure it's only used at a point where they are both known
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SavePrintSettingsToFile()
        ' Sanity check
        If m_objFileAccessor Is Nothing Then
            m_objFileAccessor = New clsFileAccessor(m_strFilename)
            m_objFileAccessor.CleanUp()
        End If

        ' Both sheets must be in the dictionary, or the indexer throws KeyNotFoundException.
        Dim xmlFragRef As XmlDocument = m_objPrintStyleSheets("RefSpec").GetStyleSheetForSaving
        Dim xmlFragClause As XmlDocument = m_objPrintStyleSheets("ScheduleOfWork").GetStyleSheetForSaving

        'Check if the print settings key has been created. This will occur if a project is migrated to QUAVOVEX 2.0 from
        'a package prior to v 2.0 and the construction and style settings have not been merged into the project
        If Not m_objFileAccessor.StoreExists(PRINT_SETTINGS_PATH) Then
            m_objFileAccessor.CleanUp()
            'Create the folder if it doesn't exist
            m_objFileAccessor.StoreCreate("Schedules/default", "PrintSettings")
            m_objFileAccessor.CleanUp()
        Else
            m_objFileAccessor.CleanUp()
        End If

        m_objFileAccessor.StreamSave(PRINT_SETTINGS_PATH, "RefSpec", xmlFragRef.OuterXml)
        m_objFileAccessor.CleanUp()
        m_objFileAccessor.StreamSave(PRINT_SETTINGS_PATH, "ScheduleOfWork", xmlFragClause.OuterXml)
        m_objFileAccessor.CleanUp()
    End Sub

    Public Sub ReplaceNamedPrintStyleSheet(ByVal strName As String, ByVal sSheetNew As clsPrintStyleSheet) Implements iQUAVOVEXDocument.ReplaceNamedPrintStyleSheet
        ' Assigning through the indexer adds a new name or replaces an existing one. Only RefSpec
        ' and ScheduleOfWork are ever written to the file.
        m_objPrintStyleSheets(strName) = sSheetNew
    End Sub

    Public Function GetNamedPrintStyleSheet(ByVal strName As String) As clsPrintStyleSheet Implements iQUAVOVEXDocument.GetNamedPrintStyleSheet
        If m_objPrintStyleSheets IsNot Nothing Then
            ' An unknown name throws rather than returning Nothing. Nothing is returned only when
            ' the dictionary was never created.
            Return m_objPrintStyleSheets(strName)
        Else
            Return Nothing
        End If
    End Function

    Public ReadOnly Property RefSpec() As clsRefSpec
        Get
            Return m_objRefSpec
        End Get
    End Property

    '''''''''''''''''''''''''''''
    ' IDisposable Support
    '''''''''''''''''''''''''''''
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Repeated calls do nothing, because disposedValue is set once the first call ends.
        If Not Me.disposedValue Then
            If disposing Then
                If Not m_objFileAccessor Is Nothing Then
                    m_objFileAccessor.CleanUp()
                    m_objFileAccessor.Dispose()
                    m_objFileAccessor = Nothing

                End If
            End If
            GC.Collect()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Function GetHeadings() As List(Of SDHeading)
        Dim lstReturn As New List(Of SDHeading)

        lstReturn.AddRange(m_dictHeadings.Values)
        Return lstReturn
    End Function

    ''' <summary>
    ''' The deep count adds each top heading's recursive subheading count. For example, three
    ''' headings reporting 2, 0 and 4 give 3 + 2 + 4 = 9.
    ''' </summary>
    Public Function GetTotalNumberOfHeadings(Optional ByVal bDeep As Boolean = False) As Integer
        If bDeep = False Then
            Return m_dictHeadings.Count
        Else
            Dim result As Integer = m_dictHeadings.Count

            For Each head As SDHeading In m_dictHeadings.Values
                result += head.GetSubHeadingCount(True)
            Next

            Return result
        End If


    End Function

    ''' <summary>
    ''' Unknown IDs are skipped. The result uses SDHeading's own sort order, not idList order.
    ''' </summary>
    Public Function GetSelectedSections(ByVal idList As List(Of String)) As List(Of SDHeading)
        Dim lstReturn As New List(Of SDHeading)
        Dim heading As SDHeading = Nothing

        For Each id As String In idList
            m_dictHeadings.TryGetValue(id, heading)
            If Not heading Is Nothing Then
                lstReturn.Add(heading)
            End If
            heading = Nothing
        Next


        lstReturn.Sort()
        Return lstReturn
    End Function

    ''' <summary>
    ''' Returns a list of standard and non-standard headings containing NRWI items only for a specific Trade
    ''' </summary>
    ''' <param name="strTradeName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetReleventSectionsByTrade(ByVal strTradeName As String, Optional ByVal bSuppressNRWI As Boolean = False) As List(Of SDHeading)
        Dim heading As SDHeading
        Dim lstReturn As New List(Of SDHeading)

        ' Headings for which GetCopyOfHeadingByTrade returns Nothing are left out.
        For Each sHeading As SDHeading In m_dictHeadings.Values

            heading = sHeading.GetCopyOfHeadingByTrade(strTradeName, bSuppressNRWI)

            If heading IsNot Nothing Then
                lstReturn.Add(heading)
            End If

        Next

        lstReturn.Sort()
        Return lstReturn
    End Function

    Public ReadOnly Property Trades() As List(Of String)
        Get
            Return m_lstTrades
        End Get
    End Property

    ''' <summary>
    ''' Returns a document version structure suitable for outputting to the text formatter
    ''' </summary>
    ''' <param name="idlist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSectionsForTextExport(Optional ByVal idList As List(Of String) = Nothing) As XmlDocument
        Dim xmlReturn As New XmlDocument
        xmlReturn.LoadXml("<TextExport/>")

        Dim xmlTextRoot As XmlElement = xmlReturn.DocumentElement

        Dim lstHeadings As List(Of SDHeading)
        ' Nothing exports every heading in dictionary order, unsorted. An empty list exports no
        ' headings.
        If idList IsNot Nothing Then
            lstHeadings = GetSelectedSections(idList)
        Else
            lstHeadings = GetHeadings()
        End If

        For Each heading As SDHeading In lstHeadings
            ' xmlReturn is passed in so the nodes belong to this document and can be appended
            ' without ImportNode.
            xmlTextRoot.AppendChild(heading.GetAsXML(xmlReturn))
        Next

        Return xmlReturn
    End Function

    ''' <summary>
    ''' Gets the relevent sections (including non-relevant WorkItemLines) for a particular construction manager 
    ''' </summary>
    ''' <param name="strTradeName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSectionsForTextExportByTrade(ByVal strTradeName As String) As XmlDocument
        Dim xmlReturn As New XmlDocument
        xmlReturn.LoadXml("<TextExport/>")

        Dim xmlTextRoot As XmlElement = xmlReturn.DocumentElement

        Dim lstHeadings As List(Of SDHeading)

        ' NRWI suppression is always on for the per-trade export.
        lstHeadings = GetReleventSectionsByTrade(strTradeName, True)

        For Each heading As SDHeading In lstHeadings
            xmlTextRoot.AppendChild(heading.GetAsXML(xmlReturn))
        Next

        Return xmlReturn
    End Function

End Class
