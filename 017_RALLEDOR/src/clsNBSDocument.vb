' Classifies a file path by its extension into a FileTypes and ProductTypes pair when constructed,
' then serves summary XML chosen by that type. Specifier files go through an NbsPerspective
' preview cached as a hidden .din file in a docinfo folder beside the document. Scheduler files
' read that .din file or a stream inside their structured storage file, and JobData files are
' loaded directly. The perspective and the open Specification are Shared, so all instances use one
' perspective and at most one open specification. Specification and IsError are meaningful only
' after OpenSpecification, and CloseWorkspace releases both shared objects.
Imports System.IO
Imports System.Xml
Imports SpecData2
Imports SchedData
Imports System.Windows.Forms
Imports System.Reflection
Imports Desaware.StorageTools.dwStg


<System.Runtime.InteropServices.ComVisible(False)> Public Class clsQUAVOVEXDocument
    ' note these extensions must match those in the installers
    Public Const EXT_SPEC As String = ".spec"
    ''' <summary>
    ''' ParseFileType compares each of these constants with a lowercased FileInfo.Extension, which
    ''' includes the leading dot. Values must therefore stay lowercase and start with a dot to be
    ''' matched.
    ''' </summary>
    Public Const EXT_OS_SPEC As String = ".stdspec"
    Public Const EXT_PRLM As String = ".prlm"
    Public Const EXT_OS_PRLM As String = ".stdprlm"
    Public Const EXT_ES_SPEC As String = ".esspec"
    Public Const EXT_ES_OS_SPEC As String = ".esstdspec"
    Public Const EXT_ES_PRLM As String = ".esprlm"
    Public Const EXT_ES_OS_PRLM As String = ".esstdprlm"
    Public Const EXT_L_SPEC As String = ".lspec"
    Public Const EXT_L_OS_SPEC As String = ".lstdspec"
    Public Const EXT_L_PRLM As String = ".lprlm"
    Public Const EXT_L_OS_PRLM As String = ".lstdprlm"
    Public Const EXT_SCHED_SDL As String = ".sdl"
    Public Const EXT_SCHED_PLM As String = ".plm"
    Public Const EXT_ASSIST_NBS As String = ".nbs"
    ''' <summary>
    ''' Scheduler Cost Tracking file is a simple self extracting zip file and not a storage file.
    ''' </summary>
    Public Const EXT_COST_TRCKING As String = ".sdlx"


    ''' <summary>
    ''' The path is kept exactly as passed in. It drives the extension parsing, Title, the docinfo
    ''' summary path and every open call.
    ''' </summary>
    Private m_strFilename As String

    'Changes made to support NBS Workspace.
    ''' <summary>
    ''' The file type.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_objFileType As FileTypes
    ''' <summary>
    ''' The Product in  which this document belongs to.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_objProductType As ProductTypes

    ''' <summary>
    ''' An instance of the NBSPerspective object, used to load and manipulate the data content of the NBS document.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_objPerspective As NbsPerspective

    ''' <summary>
    ''' An instance of the NBS SpecClass. The documents content is loaded to this instance.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_objSpecification As Specification

    Public Sub New(ByVal strFilename As String)

        MyBase.New()

        m_strFilename = strFilename
        ParseFileType(m_strFilename)
        ' m_objSpecification is Shared, so creating any document instance closes a specification
        ' that another instance had opened.
        If Not (m_objSpecification Is Nothing) Then
            CloseSpecification()
        End If
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return m_strFilename
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Select Case FileType
                Case FileTypes.SpecifierSpec, FileTypes.SpecifierPrelims, FileTypes.SpecifierStdSpec, FileTypes.SpecifierStdPrelims
                    ' Both branches give the name without directory or extension. For example,
                    ' "C:\Jobs\Main.spec" gives "Main".
                    Title = IO.Path.GetFileNameWithoutExtension(m_strFilename)
                Case Else
                    Title = IO.Path.GetFileNameWithoutExtension(m_strFilename)
            End Select


        End Get
    End Property

    Public ReadOnly Property FileType() As FileTypes
        Get
            Return m_objFileType
        End Get
    End Property

    Public ReadOnly Property Product() As ProductTypes
        Get
            Return m_objProductType
        End Get
    End Property

    ''' <summary>
    ''' The sub never throws. An empty or invalid path makes FileInfo throw, and the Catch maps that
    ''' to Unknown/Unknown.
    ''' </summary>
    Private Sub ParseFileType(ByVal strFilename As String)
        Dim strExt As String
        Try
            Dim fiFile As FileInfo
            fiFile = New FileInfo(strFilename)
            ' Lowercasing makes the match case-insensitive. For example, "Job.ESSTDPRLM" gives
            ' ".esstdprlm", which maps to SpecifierStdPrelims with EngineeringServices. The prefix
            ' decides the product: none is Building, "es" is EngineeringServices and "l" is
            ' Landscape.
            strExt = fiFile.Extension.ToLower
            Select Case strExt
                Case EXT_SPEC
                    m_objFileType = FileTypes.SpecifierSpec
                    m_objProductType = ProductTypes.Building
                Case EXT_PRLM
                    m_objFileType = FileTypes.SpecifierPrelims
                    m_objProductType = ProductTypes.Building
                Case EXT_OS_SPEC
                    m_objFileType = FileTypes.SpecifierStdSpec
                    m_objProductType = ProductTypes.Building
                Case EXT_OS_PRLM
                    m_objFileType = FileTypes.SpecifierStdPrelims
                    m_objProductType = ProductTypes.Building
                Case EXT_ES_SPEC
                    m_objFileType = FileTypes.SpecifierSpec
                    m_objProductType = ProductTypes.EngineeringServices
                Case EXT_ES_PRLM
                    m_objFileType = FileTypes.SpecifierPrelims
                    m_objProductType = ProductTypes.EngineeringServices
                Case EXT_ES_OS_SPEC
                    m_objFileType = FileTypes.SpecifierStdSpec
                    m_objProductType = ProductTypes.EngineeringServices
                Case EXT_ES_OS_PRLM
                    m_objFileType = FileTypes.SpecifierStdPrelims
                    m_objProductType = ProductTypes.EngineeringServices
                Case EXT_L_SPEC
                    m_objFileType = FileTypes.SpecifierSpec
                    m_objProductType = ProductTypes.Landscape
                Case EXT_L_PRLM
                    m_objFileType = FileTypes.SpecifierPrelims
                    m_objProductType = ProductTypes.Landscape
                Case EXT_L_OS_SPEC
                    m_objFileType = FileTypes.SpecifierStdSpec
                    m_objProductType = ProductTypes.Landscape
                Case EXT_L_OS_PRLM
                    m_objFileType = FileTypes.SpecifierStdPrelims
                    m_objProductType = ProductTypes.Landscape

                Case EXT_SCHED_SDL
                    m_objFileType = FileTypes.SchedulerSchedule
                    m_objProductType = ProductTypes.Scheduler
                Case EXT_SCHED_PLM
                    m_objFileType = FileTypes.SchedulerPrelims
                    m_objProductType = ProductTypes.SchedulerPrelims

                Case EXT_ASSIST_NBS
                    m_objFileType = FileTypes.AssistantNBS
                    m_objProductType = ProductTypes.Assistant

                Case ".xml"
                    ' Only a file named JobData.xml, in any letter case, counts as CA job data.
                    ' Every other .xml file is Unknown.
                    If String.Compare(fiFile.Name, "JobData.xml", True) = 0 Then
                        m_objFileType = FileTypes.JobData
                        m_objProductType = ProductTypes.CA
                    Else
                        m_objFileType = FileTypes.Unknown
                        m_objProductType = ProductTypes.Unknown
                    End If
                Case ".pdf"
                    m_objFileType = FileTypes.PDF
                    m_objProductType = ProductTypes.RecognisedOther
                Case ".htm", ".html", ".mht"
                    m_objFileType = FileTypes.RecognisedOther
                    m_objProductType = ProductTypes.RecognisedOther
                Case ".zip"
                    m_objFileType = FileTypes.ZIP
                    m_objProductType = ProductTypes.RecognisedOther
                Case EXT_COST_TRCKING
                    m_objFileType = FileTypes.CostTracking
                    m_objProductType = ProductTypes.CostTracking
                Case ".dwf", ".dwfx"
                    m_objFileType = FileTypes.AutoDesk
                    m_objProductType = ProductTypes.RecognisedOther
                Case Else
                    m_objFileType = FileTypes.Unknown
                    m_objProductType = ProductTypes.Unknown
            End Select
        Catch ex As Exception
            ' Any failure leaves both fields Unknown, the same result as an unrecognised
            ' extension.
            m_objFileType = FileTypes.Unknown
            m_objProductType = ProductTypes.Unknown
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Summary Xml for the document, as generated by the NBS Perspective.
    ''' </summary>
    ''' <returns>XmlDocument containing summary information of the document.</returns>
    ''' <remarks></remarks>
    Public Function GetSummaryXml() As XmlDocument

        Dim objSummaryDoc As XmlDocument = Nothing

        ' Types without a case, and the three empty cases, return Nothing, so callers must expect
        ' Nothing for PDF, ZIP, CostTracking, AutoDesk and similar files.
        Select Case m_objFileType
            Case FileTypes.SchedulerSchedule, FileTypes.SchedulerPrelims
                objSummaryDoc = GetSchedulerSummaryXml()
            Case FileTypes.SpecifierSpec, FileTypes.SpecifierPrelims, _
                FileTypes.SpecifierStdSpec, FileTypes.SpecifierStdPrelims
                objSummaryDoc = GetSpecifierSummaryXml()
            Case FileTypes.JobData
                objSummaryDoc = GetJobDetailsXML()
            Case FileTypes.Unknown
            Case FileTypes.RecognisedOther
            Case FileTypes.AssistantNBS

        End Select

        Return objSummaryDoc

    End Function

    ''' <summary>
    ''' Returns the Xml for the specifier summary information.
    ''' </summary>
    ''' <returns>Summary Xml representing the specifier summary information.</returns>
    ''' <remarks>It first looks for the summary information in the files docinfo folder. 
    ''' If the files last modified data differs from the one in the summary info, the 
    ''' summary info is regenerated from the NBSPerspective. Usually it shall attempt
    ''' to read the Summary information from the file, then generate it using the 
    ''' NBSPerspective if none is present or  if the last modified dates differs.</remarks>
    Private Function GetSpecifierSummaryXml() As XmlDocument

        Dim objSummaryDoc As XmlDocument
        ' Dots in the path become dashes and only the last component is kept. For example,
        ' "C:\Jobs\Main.spec" gives "C:\Jobs\docinfo\Main-spec.din".
        Dim strXmlSummaryFile As String = String.Format("{0}\docinfo\{1}.din", Path.GetDirectoryName(m_strFilename), Path.GetFileName(m_strFilename.Replace(".", "-")))
        Dim bLoad As Boolean = False

        objSummaryDoc = Nothing
        bLoad = True

        'First attempt to read the summary from the file.
        Try
            If File.Exists(strXmlSummaryFile) Then
                Dim fiSpecFile As New FileInfo(m_strFilename)
                Dim fiSummaryFile As New FileInfo(strXmlSummaryFile)
                'Check: if file dates are the same, then load the previously saved summary.
                If fiSpecFile.LastWriteTimeUtc = fiSummaryFile.LastWriteTimeUtc Then
                    objSummaryDoc = New XmlDocument
                    objSummaryDoc.Load(strXmlSummaryFile)
                    bLoad = False
                End If
            End If
        Catch ex As Exception
            ' bLoad is still True here, so a failed read of the cache falls through to
            ' regeneration.
            objSummaryDoc = Nothing
        End Try

        'Next attempt to regenerate the summary info, only if the summary info could not be loaded from the file.
        If bLoad Then
            Try
                ' DirectoryInfo is built on the summary file path, and its Attributes reads that
                ' file's attributes.
                Dim di As New DirectoryInfo(strXmlSummaryFile)
                Dim strSummaryXml As String
                ' Not binds more loosely than =, so this tests whether the ReadOnly bit is set. A
                ' read-only summary file is never rewritten; the preview is made in memory only.
                If File.Exists(strXmlSummaryFile) AndAlso Not (di.Attributes And FileAttributes.ReadOnly) = 0 Then

                    strSummaryXml = GetSpeciferSummaryFromSpecData(strXmlSummaryFile, True)

                Else

                    Try
                    strSummaryXml = GetSpeciferSummaryFromSpecData(strXmlSummaryFile, False)

                    Dim fiSpecFile = New FileInfo(m_strFilename)
                    Dim fiSummaryFile = New FileInfo(strXmlSummaryFile)
                    ' Copying the spec's timestamp onto the new summary makes the date test at 393
                    ' succeed on the next call.
                    fiSummaryFile.LastWriteTimeUtc = fiSpecFile.LastWriteTimeUtc
                    Catch exWrite As Exception
                        ' A folder that can't be written, such as a read-only share, gets the
                        ' summary in memory.
                        strSummaryXml = GetSpeciferSummaryFromSpecData(strXmlSummaryFile, True)
                    End Try
                End If


                objSummaryDoc = New XmlDocument
                ' An empty or malformed preview string makes LoadXml throw, and the Catch turns
                ' that into a Nothing result.
                objSummaryDoc.LoadXml(strSummaryXml)
            Catch ex As Exception
                objSummaryDoc = Nothing
            End Try
        End If

        Return objSummaryDoc

    End Function

    Private Function GetSpeciferSummaryFromSpecData(ByVal strXmlSummaryPath As String, ByVal bReadOnlyMode As Boolean) As String

        Dim strDocumentInfo As String = ""
        Dim swXmlSummary As StreamWriter

        ' The perspective is created once and shared by all instances. The security file is looked
        ' up in a Resources folder beside the executing assembly.
        If m_objPerspective Is Nothing Then
            m_objPerspective = New NbsPerspective
            m_objPerspective.SecurityFile = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Resources\security.psps"
        End If

        ' Scheduler, CA and unknown products fall back to the Building product ID.
        ' OpenSpecification uses the same mapping.
        Select Case m_objProductType
            Case ProductTypes.Building
                m_objPerspective.ProductId = smProductID.smProductBuilding
            Case ProductTypes.EngineeringServices
                m_objPerspective.ProductId = smProductID.smProductES
            Case ProductTypes.Landscape
                m_objPerspective.ProductId = smProductID.smProductLandscape
            Case Else
                m_objPerspective.ProductId = smProductID.smProductBuilding
        End Select
        If Not bReadOnlyMode Then


            ' Output the contents of the Xml based Document Info File.
            If Not Directory.Exists(Path.GetDirectoryName(strXmlSummaryPath)) Then
                ' A new docinfo folder is created hidden. A folder that already exists keeps its
                ' attributes.
                Directory.CreateDirectory(Path.GetDirectoryName(strXmlSummaryPath)).Attributes = FileAttributes.Hidden
            End If
            ' The summary file is hidden, and opening a hidden file with FileMode.Create, as
            ' StreamWriter does, throws UnauthorizedAccessException. Deleting it first avoids
            ' that.
            If File.Exists(strXmlSummaryPath) Then
                File.Delete(strXmlSummaryPath)
            End If
            swXmlSummary = New StreamWriter(strXmlSummaryPath)
            Try
                strDocumentInfo = m_objPerspective.GenerateDocumentPreview(m_strFilename, GetSpecDataPwd)
                ' An empty preview still leaves an empty file on disk. The caller then fails in
                ' LoadXml, and later cache loads fail and regenerate.
                If Not strDocumentInfo = "" Then
                    swXmlSummary.Write(strDocumentInfo)
                End If
                swXmlSummary.Flush()
            Finally
                swXmlSummary.Close()
                swXmlSummary.Dispose()
            End Try
            Dim fi As New FileInfo(strXmlSummaryPath)
            ' Assigning Attributes replaces all existing flags with Hidden alone.
            fi.Attributes = FileAttributes.Hidden
        Else
            strDocumentInfo = m_objPerspective.GenerateDocumentPreview(m_strFilename, GetSpecDataPwd)
        End If
        Return strDocumentInfo

    End Function

    Public ReadOnly Property Specification() As Specification
        Get
            Return m_objSpecification
        End Get
    End Property

    ''' <summary>
    ''' Opens the specification using the NBS Perspective object.
    ''' </summary>
    ''' <remarks>If the file is already open, it closes the existing file and reopens it.</remarks>
    Public Sub OpenSpecification()
        ' Clearing the message first makes IsError report only the outcome of this call.
        m_strErrorMessage = ""
        If Not m_objSpecification Is Nothing Then
            CloseSpecification()
        End If
        If m_objPerspective Is Nothing Then
            m_objPerspective = New NbsPerspective
            m_objPerspective.SecurityFile = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Resources\security.psps"
        End If
        Select Case m_objProductType
            Case ProductTypes.Building
                m_objPerspective.ProductId = smProductID.smProductBuilding
            Case ProductTypes.EngineeringServices
                m_objPerspective.ProductId = smProductID.smProductES
            Case ProductTypes.Landscape
                m_objPerspective.ProductId = smProductID.smProductLandscape
            Case Else
                m_objPerspective.ProductId = smProductID.smProductBuilding
        End Select
        m_objSpecification = m_objPerspective.OpenSpecification(m_strFilename, GetSpecDataPwd)
        ' A Nothing result from the perspective is the only failure recorded. Exceptions from
        ' OpenSpecification propagate to the caller.
        If m_objSpecification Is Nothing Then
            m_strErrorMessage = "Error opening specification"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The sub is Shared, so it closes the one specification for all instances. Errors from Close
    ''' are swallowed so the reference is always cleared.
    ''' </summary>
    Public Shared Sub CloseSpecification()
        Try
            If Not m_objSpecification Is Nothing Then
                m_objSpecification.Close()
            End If
        Catch ex As Exception
        End Try
        ' Clearing the reference lets OpenSpecification and the constructor see that nothing is
        ' open.
        m_objSpecification = Nothing
    End Sub

    Public Shared Sub CloseWorkspace()
        ' The specification is released before the perspective that opened it. Afterwards the next
        ' GetSpeciferSummaryFromSpecData or OpenSpecification call builds a fresh perspective.
        CloseSpecification()
        If Not m_objPerspective Is Nothing Then
            m_objPerspective.Close()
            m_objPerspective = Nothing
        End If
    End Sub

    Private m_strErrorMessage As String

    Public ReadOnly Property IsError() As Boolean
        Get
            ' m_strErrorMessage starts as Nothing, and in Visual Basic Nothing = "" is True.
            ' IsError is therefore False before any OpenSpecification call.
            Return Not m_strErrorMessage = ""
        End Get
    End Property

#Region "Schedule Methods"

    Private Function GetSchedulerSummaryXml() As XmlDocument

        Dim objSummaryDoc As XmlDocument
        Dim strXmlSummaryFile As String = String.Format("{0}\docinfo\{1}.din", Path.GetDirectoryName(m_strFilename), Path.GetFileName(m_strFilename.Replace(".", "-")))

        objSummaryDoc = Nothing

        ' Unlike the specifier path, an existing .din file is used without comparing dates. Load
        ' or storage failures are not caught here and propagate out of GetSummaryXml.
        If File.Exists(strXmlSummaryFile) Then
            objSummaryDoc = New XmlDocument

            objSummaryDoc.Load(strXmlSummaryFile)
        Else
            objSummaryDoc = New XmlDocument
            Dim strSummary As String = GetSchedulerSummaryFromStorageFile()

            objSummaryDoc.LoadXml(strSummary)
        End If

        Return objSummaryDoc

    End Function

    Private Function GetSchedulerSummaryFromStorageFile() As String

        Dim objStorage As New dwStorage

        Dim iStorage As dStorage = Nothing
        Dim schedStor As dStorage = Nothing
        Dim primeStor As dStorage = Nothing
        Dim schedStm As dStream = Nothing
        Dim svLength As Object
        Dim strStreamText As String
        Dim strBuffer As String = ""

        ' The open happens before the Try, so a failure to open the storage file propagates with
        ' nothing to release. The share mode lets other processes keep the file open.
        iStorage = objStorage.OpenStorageFile(m_strFilename, stgOpen.STGM_DIRECTREAD Or stgOpen.STGM_SHARE_DENY_NONE)

        Try

        Select Case m_objFileType
            Case FileTypes.SchedulerSchedule
                schedStor = iStorage.OpenStorage("Schedules", stgOpen.STGM_READ)
                primeStor = schedStor.OpenStorage("default", stgOpen.STGM_READ)
                schedStm = primeStor.OpenStream("SchedulePropertiesXml", smRW.READ)
            Case FileTypes.SchedulerPrelims
                primeStor = iStorage.OpenStorage("Prelims", stgOpen.STGM_READ)
                schedStm = primeStor.OpenStream("summaryStream", smRW.READ)
            Case Else
                ' Returning from inside the Try still runs the Finally block, which releases
                ' iStorage.
                Return strBuffer
        End Select

        svLength = 0

        ' svLength, filled by VariantGet, sets the length of the space-filled string buffer that
        ' Get receives.
        schedStm.VariantGet(0, svLength)

        strStreamText = New String(" ", CType(svLength, Integer))

        schedStm.Get(-1, strStreamText)

        strBuffer = strStreamText.ToString

        Finally
        ' Streams and substorages are released child before parent, ending with the root storage.
        If Not schedStm Is Nothing Then
            schedStm.Finalize()
            schedStm = Nothing
        End If

        If Not primeStor Is Nothing Then
            primeStor.Finalize()
            primeStor = Nothing
        End If
        If Not schedStor Is Nothing Then
            schedStor.Finalize()
            schedStor = Nothing
        End If
        If Not primeStor Is Nothing Then
            primeStor.Finalize()
            primeStor = Nothing
        End If
        If Not iStorage Is Nothing Then
            iStorage.Finalize()
            iStorage = Nothing
        End If
        GC.Collect()
        End Try

        Return strBuffer

    End Function


    ''' <summary>
    ''' Returns Nothing for non-scheduler types, and also when the document constructor throws,
    ''' because that exception is swallowed.
    ''' </summary>
    Public Function OpenSchedulerDocument() As iQUAVOVEXDocument

        Dim objSchedDoc As iQUAVOVEXDocument = Nothing

        Try
            Select Case m_objFileType
                Case FileTypes.SchedulerSchedule
                    objSchedDoc = New clsScheduleDocument(FileName, True)
                Case FileTypes.SchedulerPrelims
                    objSchedDoc = New clsPrelimDocument(FileName)
                Case Else
                    Return Nothing

            End Select
        Catch ex As Exception

        End Try
        Return objSchedDoc

    End Function

#End Region

#Region "CA Methods"
    Private Function GetJobDetailsXML() As XmlDocument
        Dim objJobsXML As New XmlDocument

        Try
            ' The whole JobData file is returned as the summary. Unreadable or malformed XML
            ' returns Nothing.
            objJobsXML.Load(m_strFilename)
            Return objJobsXML
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' The values are implicit and start at 0, so Unknown is the default and an unassigned
    ''' m_objFileType reads as Unknown.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> Public Enum FileTypes
        Unknown
        RecognisedOther
        AssistantNBS
        SpecifierSpec
        SpecifierPrelims
        SpecifierStdSpec
        SpecifierStdPrelims
        SchedulerSchedule
        SchedulerPrelims
        JobData
        PDF
        ZIP
        CostTracking
        AutoDesk
    End Enum

    ''' <summary>
    ''' Unknown is 0 as well, so a document whose type was never set reports an Unknown product.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> Public Enum ProductTypes
        Unknown
        RecognisedOther
        CA
        Assistant
        Building
        EngineeringServices
        Landscape
        Scheduler
        SchedulerPrelims
        CostTracking
    End Enum

End Class
