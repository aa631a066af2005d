' Holds a prelims document made of a keyed set of sections built from SectionHeading elements,
' plus one print style sheet named Prelims that is read through a file accessor on the named file.
' Both constructors load the style sheet first. If the print settings store is absent, it is
' created from a registry-named settings file or the embedded master document, and styles missing
' from an older stored sheet are added. The one-argument constructor merges the stored summary
' with the stored defaults before building sections. The accessor gets CleanUp after each store
' call. The first constructor disposes the accessor at once, so SavePrintSettingsToFile reopens it
' on demand.
Option Explicit On
Option Strict On

Imports System
Imports System.Xml
Public Class clsPrelimDocument
    Implements SchedData.iQUAVOVEXDocument
    Implements IDisposable

#Region "Constants"
    ''' <summary>
    ''' Kept so SavePrintSettingsToFile can reopen the accessor after it has been released.
    ''' </summary>
    Private m_strFilename As String

    ''' <summary>
    ''' Set to Nothing by the first constructor and by Dispose, and recreated by
    ''' SavePrintSettingsToFile.
    ''' </summary>
    Private m_objFileAccessor As clsFileAccessor
    ''' <summary>
    ''' Keyed by sheet name; LoadPrintStyleSheets adds only the Prelims entry.
    ''' </summary>
    Private m_objPrintStyleSheets As Dictionary(Of String, clsPrintStyleSheet)

    ''' <summary>
    ''' Keyed by SectionKey; Dictionary.Add throws on a repeated key, so two SectionHeading elements
    ''' with the same key make construction fail.
    ''' </summary>
    Private m_objSections As New Dictionary(Of String, clsPrelimSection)

    ''' <summary>
    ''' When StoreExists reports this path absent, StoreCreate is called with the parts Prelims and
    ''' PrintSettings.
    ''' </summary>
    Private Const PRINT_SETTINGS_PATH As String = "Prelims/PrintSettings"
#End Region

    ''' <summary>
    ''' Sections come from the XML passed in, and the file is used only for print settings; the
    ''' accessor is released before the sections are read.
    ''' </summary>
    Public Sub New(ByVal strFileName As String, ByVal xmlRawPrelim As XmlDocument)
        m_strFilename = strFileName
        m_objFileAccessor = New clsFileAccessor(strFileName)

        'Print Settings
        LoadPrintStyleSheets()

        ' Leaving the field Nothing is what SavePrintSettingsToFile checks before reopening the
        ' file.
        m_objFileAccessor.CleanUp()
        m_objFileAccessor.Dispose()
        m_objFileAccessor = Nothing
        GC.Collect()

        ' A SectionHeading at any depth becomes a section; Reload repeats this loop on a fresh
        ' dictionary.
        For Each eleSection As XmlElement In xmlRawPrelim.SelectNodes("//SectionHeading")
            Dim sect As New clsPrelimSection(eleSection)
            m_objSections.Add(sect.SectionKey, sect)
        Next

    End Sub


    ''' <summary>
    ''' Reads the summary stream, then the default stream, both under the Prelims store; if either
    ''' stream is empty, no sections are created.
    ''' </summary>
    Public Sub New(ByVal strFilename As String)
        m_strFilename = strFilename

        m_objFileAccessor = New clsFileAccessor(strFilename)

        'Print Settings
        LoadPrintStyleSheets()


        Dim strPrelims As String
        Dim xmlSummary As New XmlDocument
        Dim xmlNew As New XmlDocument
        strPrelims = m_objFileAccessor.StreamLoad("Prelims", "summaryStream")
        m_objFileAccessor.CleanUp()

        If strPrelims <> "" Then
            xmlSummary.LoadXml(strPrelims)

            'Load the default.
            strPrelims = ""
            strPrelims = m_objFileAccessor.StreamLoad("Prelims", "default")
            m_objFileAccessor.CleanUp()

            If strPrelims <> "" Then
                xmlNew.LoadXml(strPrelims)

                Dim tmpPrelimDoc As XmlDocument
                Dim ndPrelimSection As XmlElement
                Dim strFind As String
                Dim eleParent As XmlElement
                Dim eleTmp As XmlElement

                tmpPrelimDoc = xmlSummary

                eleParent = tmpPrelimDoc.DocumentElement
                eleTmp = tmpPrelimDoc.CreateElement("tmp")
                ' %1 becomes each summary heading's key, so key A1 gives
                ' //SectionHeading[@key='A1'][@chk='1'], which matches a default heading only when
                ' it is checked.
                strFind = "//SectionHeading[@key='%1'][@chk='1']"

                ' now merge in the new default data to the actual document.
                For Each ndCheck As XmlElement In tmpPrelimDoc.SelectNodes("//SectionHeading")
                    If ndCheck.HasAttribute("key") Then
                        ndPrelimSection = CType(xmlNew.SelectSingleNode(strFind.Replace("%1", ndCheck.GetAttribute("key"))), Xml.XmlElement)
                        'The selection will return a null if this is not found.
                        If ndPrelimSection IsNot Nothing Then
                            ' ImportNode deep-copies the default heading into the summary
                            ' document, because a node owned by another document cannot be
                            ' inserted directly.
                            eleTmp = CType(tmpPrelimDoc.ImportNode(ndPrelimSection, True), XmlElement)
                            eleParent.ReplaceChild(eleTmp, ndCheck)
                        End If
                    End If
                Next

                ' Runs after the merge, so a replaced heading yields the default's content rather
                ' than the summary's.
                For Each eleSection As XmlElement In tmpPrelimDoc.SelectNodes("//SectionHeading")
                    Dim sect As New clsPrelimSection(eleSection)
                    m_objSections.Add(sect.SectionKey, sect)
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Discards every current section and rebuilds from the given XML; print style sheets are left
    ''' as they are.
    ''' </summary>
    Public Sub Reload(ByVal xmlRawPrelim As XmlDocument)
        m_objSections = New Dictionary(Of String, clsPrelimSection)

        For Each eleSection As XmlElement In xmlRawPrelim.SelectNodes("//SectionHeading")
            Dim sect As New clsPrelimSection(eleSection)
            m_objSections.Add(sect.SectionKey, sect)
        Next
    End Sub

    Public ReadOnly Property FileName() As String Implements iQUAVOVEXDocument.FileName
        Get
            Return m_strFilename
        End Get
    End Property

    Public ReadOnly Property documentType() As iQUAVOVEXDocument.QUAVOVEXDocumentType Implements SchedData.iQUAVOVEXDocument.documentType
        Get
            Return iQUAVOVEXDocument.QUAVOVEXDocumentType.Prelims
        End Get
    End Property

    ''' <summary>
    ''' Ensures the store exists and loads the Prelims sheet from it. When the stored version
    ''' attribute is empty or compares lower as a string than the master's, styles the stored sheet
    ''' lacks are added.
    ''' </summary>
    Private Sub LoadPrintStyleSheets()
        m_objPrintStyleSheets = New Dictionary(Of String, clsPrintStyleSheet)

        '启动一个版本检查机制
        If m_objFileAccessor.StoreExists(PRINT_SETTINGS_PATH) = False Then
            m_objFileAccessor.CleanUp()
            UpgradePrinting()
        End If
        m_objFileAccessor.CleanUp()

        Dim xmlStyles As New XmlDocument
        ' This stream holds the StyleSheet XML written by UpgradePrinting or
        ' SavePrintSettingsToFile.
        xmlStyles.LoadXml(m_objFileAccessor.StreamLoad(PRINT_SETTINGS_PATH, "Prelims"))
        m_objFileAccessor.CleanUp()

        Dim sheet As New clsPrintStyleSheet(xmlStyles, "Prelims")

        'Get the master document to compare the version to the cuurent printing style
        Dim xmlMaster As New XmlDocument
        ' The embedded master document supplies the StyleSheet with id Prelims whose version and
        ' styles serve as the reference.
        xmlMaster.LoadXml(My.Resources.MasterDoc)
        Dim strVersion As String = xmlStyles.DocumentElement.GetAttribute("version")
        Dim xnCurPS As XmlElement

        xnCurPS = CType(xmlMaster.SelectSingleNode("//StyleSheet[@id='Prelims']"), XmlElement)

        If strVersion = "" OrElse strVersion < xnCurPS.GetAttribute("version") Then
            ' Styles are inserted only when their id is not found in the loaded sheet, so existing
            ' styles are kept; inserts are keyed by the element's Name.
            For Each xe As XmlElement In xnCurPS.SelectNodes("//StyleSheet[@id='Prelims']/Styles/StyleElement")
                If sheet.GetSelectedStyle(xe.GetAttribute("id")) Is Nothing Then
                    Dim PS As New clsPrintStyleElement(xe)

                    sheet.InsertStyle(PS.Name, PS)
                End If
            Next
        End If

        m_objPrintStyleSheets.Add("Prelims", sheet)
    End Sub

    ''' <summary>
    ''' Seeds the store with the Prelims StyleSheet taken from GetPrintStyleSheets, creating the
    ''' store first if it is missing; LoadPrintStyleSheets calls it when the store is absent.
    ''' </summary>
    Private Sub UpgradePrinting()
        Dim xmlMaster As XmlDocument
        xmlMaster = GetPrintStyleSheets()

        If m_objFileAccessor.StoreExists(PRINT_SETTINGS_PATH) = False Then
            m_objFileAccessor.CleanUp()
            m_objFileAccessor.StoreCreate("Prelims", "PrintSettings")
            m_objFileAccessor.CleanUp()

        Else
            m_objFileAccessor.CleanUp()
        End If

        'Save the document back
        Dim xePrintSettings As XmlElement
        ' Only this element is saved, so LoadPrintStyleSheets reads it back as a document whose
        ' root carries the version attribute.
        xePrintSettings = CType(xmlMaster.SelectSingleNode("//StyleSheet[@id='Prelims']"), XmlElement)
        m_objFileAccessor.StreamSave(PRINT_SETTINGS_PATH, "Prelims", xePrintSettings.OuterXml)
        m_objFileAccessor.CleanUp()

    End Sub

    ''' <summary>
    ''' Prefers the file named by the OfficePrintSettings value under the current user's registry
    ''' key, adding the master Prelims sheet if that file lacks one. If the file is missing, or on
    ''' any exception such as an absent key leaving RegUser Nothing, it falls back to the embedded
    ''' master document.
    ''' </summary>
    Public Function GetPrintStyleSheets() As XmlDocument
        Try
            Dim xmlStyleSheets As New XmlDocument

            Dim RegUser As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\QUAVABEX Ltd.\QUAVOVEXScheduler\UserSettings", False)

            ' An absent value yields the empty default, which makes FileExists false and so
            ' selects the master document.
            Dim PrintSettingsPath As String = CType(RegUser.GetValue("OfficePrintSettings", ""), String)
            If My.Computer.FileSystem.FileExists(PrintSettingsPath) Then
                Dim xmlStyleSheetsTemp As XmlDocument = New XmlDocument
                Dim xmlMaster As XmlDocument = New XmlDocument

                xmlStyleSheetsTemp.Load(PrintSettingsPath)
                xmlMaster.LoadXml(My.Resources.MasterDoc)

                If xmlStyleSheetsTemp.SelectSingleNode("//StyleSheet[@id='Prelims']") Is Nothing Then

                    Dim xeTemp As XmlElement

                    xeTemp = CType(xmlStyleSheetsTemp.ImportNode(xmlMaster.SelectSingleNode("//StyleSheet[@id='Prelims']"), True), XmlElement)
                    ' Only the in-memory copy gains the sheet; the settings file on disk is not
                    ' written.
                    xmlStyleSheetsTemp.SelectSingleNode("//PrintSettings").AppendChild(xeTemp)

                End If

                Return xmlStyleSheetsTemp
            Else
                xmlStyleSheets.LoadXml(My.Resources.MasterDoc)
                Return xmlStyleSheets
            End If

        Catch ex As Exception
            Dim tmpDoc As New XmlDocument
            tmpDoc.LoadXml(My.Resources.MasterDoc)
            Return tmpDoc
        End Try

    End Function

    ''' <summary>
    ''' The Item setter adds the name when missing and otherwise overwrites it.
    ''' </summary>
    Public Sub ReplaceNamedPrintStyleSheet(ByVal strName As String, ByVal sSheetNew As clsPrintStyleSheet) Implements iQUAVOVEXDocument.ReplaceNamedPrintStyleSheet
        m_objPrintStyleSheets.Item(strName) = sSheetNew
    End Sub

    ''' <summary>
    ''' Updates only the in-memory sheet; SavePrintSettingsToFile is what writes it to the file.
    ''' </summary>
    Public Sub SavePrintSettings(ByVal sStyleSheet As clsPrintStyleSheet) Implements iQUAVOVEXDocument.SavePrintSettings
        ReplaceNamedPrintStyleSheet(sStyleSheet.SheetName, sStyleSheet)
    End Sub

    ''' <summary>
    ''' Writes the in-memory Prelims sheet to the file, reopening the accessor if needed and
    ''' creating the store when missing; a reopened accessor stays open until Dispose.
    ''' </summary>
    Public Sub SavePrintSettingsToFile()
        Dim xmlSchedule As XmlDocument

        If m_objFileAccessor Is Nothing Then
            m_objFileAccessor = New clsFileAccessor(Me.m_strFilename)
            m_objFileAccessor.CleanUp()
        End If

        ' Item throws KeyNotFoundException if no Prelims sheet exists; LoadPrintStyleSheets adds
        ' one whenever construction completes.
        xmlSchedule = m_objPrintStyleSheets.Item("Prelims").GetStyleSheetForSaving()

        If m_objFileAccessor IsNot Nothing Then

            'Check to see if the PrintSetting store exists.
            If m_objFileAccessor.StoreExists(PRINT_SETTINGS_PATH) = False Then
                m_objFileAccessor.CleanUp()
                m_objFileAccessor.StoreCreate("Prelims", "PrintSettings")
                m_objFileAccessor.CleanUp()

            Else
                m_objFileAccessor.CleanUp()
            End If

            'Save the document back
            m_objFileAccessor.StreamSave(PRINT_SETTINGS_PATH, "Prelims", xmlSchedule.OuterXml)
            m_objFileAccessor.CleanUp()
        End If

    End Sub

    ''' <summary>
    ''' Nothing is returned only when the dictionary is unset; an unknown name makes Item throw.
    ''' </summary>
    Public Function GetNamedPrintStyleSheet(ByVal strName As String) As clsPrintStyleSheet Implements iQUAVOVEXDocument.GetNamedPrintStyleSheet
        If m_objPrintStyleSheets IsNot Nothing Then
            Return m_objPrintStyleSheets.Item(strName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The list is new, but the sections in it are the held instances; order follows dictionary
    ''' enumeration.
    ''' </summary>
    Public Function AllSections() As List(Of clsPrelimSection)
        Dim lsSections As New List(Of clsPrelimSection)

        lsSections.AddRange(m_objSections.Values)

        Return lsSections
    End Function

    ''' <summary>
    ''' Includes sections whose heading had chk equal to 1 when the section was built.
    ''' </summary>
    Public Function PrintableSections() As List(Of clsPrelimSection)
        Dim lsSections As New List(Of clsPrelimSection)
        Dim sectionCurrent As clsPrelimSection

        For Each sectionCurrent In m_objSections.Values
            If sectionCurrent.SectionChecked Then
                lsSections.Add(sectionCurrent)
            End If
        Next

        Return lsSections
    End Function

    ''' <summary>
    ''' Each id is looked up as a section key, and the result is sorted by key through
    ''' clsPrelimSection.CompareTo; a repeated id adds the same section twice.
    ''' </summary>
    Public Function GetSelectedSections(ByVal idList As List(Of String)) As List(Of clsPrelimSection)
        Dim lsSections As New List(Of clsPrelimSection)
        Dim sectionCurrent As clsPrelimSection
        Dim id As String
        For Each id In idList
            sectionCurrent = m_objSections.Item(id)
            If sectionCurrent IsNot Nothing Then
                lsSections.Add(sectionCurrent)
            End If
            sectionCurrent = Nothing
        Next

        lsSections.Sort()
        Return lsSections
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The accessor is released only when disposing is True, but the flag is set either way, so
        ' later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Not (m_objFileAccessor Is Nothing) Then

                    m_objFileAccessor.CleanUp()
                    m_objFileAccessor.Dispose()
                    m_objFileAccessor = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Builds a TextExport document of SectionHeading copies taken from the given ids, or from the
    ''' checked sections when no list is given. Clauses whose chk is not 1 are dropped from each
    ''' copy before it is appended.
    ''' </summary>
    Public Function GetSectionsForTextExport(Optional ByVal idList As List(Of String) = Nothing) As XmlDocument
        Dim secCurrent As clsPrelimSection
        Dim secList As List(Of clsPrelimSection)
        Dim xeHeading As XmlElement
        Dim doc As New XmlDocument
        Dim ele As XmlElement
        doc.LoadXml("<TextExport/>")
        ele = doc.DocumentElement

        If idList IsNot Nothing Then
            secList = GetSelectedSections(idList)
        Else
            secList = PrintableSections()
        End If

        For Each secCurrent In secList
            ' Each section document holds its SectionHeading under PrelimSection; it is imported
            ' so it can be appended to this new document.
            xeHeading = CType(doc.ImportNode(secCurrent.SectionXML.SelectSingleNode("//SectionHeading"), True), XmlElement)

            For Each clause As XmlElement In xeHeading.SelectNodes("//Clause")
                If clause.GetAttribute("chk") <> "1" Then
                    xeHeading.RemoveChild(clause)
                End If
            Next

            ele.AppendChild(xeHeading)
        Next

        Return doc
    End Function

End Class
