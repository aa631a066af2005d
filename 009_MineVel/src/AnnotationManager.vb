Imports System.IO
Imports QuadeLix
Imports DorvaBex
Imports System.Windows.Forms

''' <summary>
''' Provides many options for the user to view the annotations linked to in an NBS document.
''' </summary>
<Microsoft.VisualBasic.ComClass(AnnotationManager.ClassId, AnnotationManager.InterfaceId, AnnotationManager.EventsId)> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class AnnotationManager

    ''' <summary>
    ''' The form is held WithEvents so FormClosed can dispose it and release the reference.
    ''' </summary>
    Private WithEvents m_frmAnnot As New frmAnnotationPicker
    Private m_lstNodeTags As New List(Of clsNodeTag)
    Private m_boolCopyToClipboard As Boolean

    ''' <summary>
    ''' Corresponds to the description given by the [Annotations for SL] button on the RMA toolbar.
    ''' Opens the Annotation for SL dialog and returns any answers which have been created.
    ''' </summary>
    ''' <param name="filePath">The file path of the NBS project containing the annotations.</param>
    ''' <returns>MineVel.Annotation object</returns>
    Public Function SelectAnnotation(ByVal filePath As String) As MineVel.Annotation
        ' Each call builds a new picker. ShowDialog blocks until the user closes it, so
        ' Annotation is read only after the dialog ends.
        Dim objFrm As New frmAnnotationPicker
        objFrm.SpecificationPath = filePath
        objFrm.acQuavovexMain.InitForShowOnceApp(ucAnnotationControl.ViewTab.Annotations, Nothing)
        objFrm.ShowDialog()
        Return objFrm.Annotation()

    End Function

    ''' <summary>
    ''' Corresponds to the description given by the [Annotations for SL] button on the RMA toolbar.
    ''' Opens the Annotation for SL dialog with the pre-filled data item and then returns any answers which have been created.
    ''' </summary>
    ''' <param name="filePath">The file path of the NBS project containing the annotations.</param>
    ''' <returns>MineVel.Annotation object</returns>
    Public Function SelectAnnotation(ByVal filePath As String, ByVal objAnn As MineVel.Annotation) As MineVel.Annotation
        Dim objFrm As New frmAnnotationPicker
        objFrm.SpecificationPath = filePath
        ' The supplied annotation is passed to the control to pre-fill the dialog. The other
        ' overload passes Nothing.
        objFrm.acQuavovexMain.InitForShowOnceApp(ucAnnotationControl.ViewTab.Annotations, objAnn)
        objFrm.ShowDialog()
        Return objFrm.Annotation()

    End Function

    ''' <summary>
    ''' Opens an NBS Open File dialog returning the path of the selected document.
    ''' </summary>
    ''' <returns>String - The file path.</returns>
    Public Function SelectSpecification() As String

        Dim objFileDialog As New OpenFileDialog
        objFileDialog.Title = "Select NBS document"

        Dim strInitialDirectory As String = ""

        strInitialDirectory = My.Settings.strFilePath

        ' An empty or deleted saved folder falls back to My Documents, because
        ' Directory.Exists is false for both.
        If Not System.IO.Directory.Exists(strInitialDirectory) Then
            strInitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If

        objFileDialog.InitialDirectory = strInitialDirectory

        Dim strFilterText As String = ""
        ' The filter is a sequence of description|pattern pairs. Every entry after this one
        ' must keep its own leading description so the pairs stay aligned.
        strFilterText = "NBS files (*.spex; *.spec; *.stdspec; *.sdl; *.sdlx; *.esspec; *.esstdspec; *.lspec; *.lstdspec; *.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm)|"
        strFilterText &= "*.spex; *.spec; *.stdspec; *.sdl; *.sdlx; *.esspec; *.esstdspec; *.lspec; *.lstdspec; *.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm |"
        strFilterText &= "Building files (*.spec; *.stdspec; *.prlm; *.stdprlm )|*.spec; *.stdspec; *.prlm; *.stdprlm |"
        strFilterText &= "Landscape files (*.lspec; *.lstdspec; *.lprlm; *.lstdprlm )|*.lspec; *.lstdspec; *.lprlm; *.lstdprlm |"
        strFilterText &= "ES files (*.esspec; *.esstdspec; *.esprlm; *.esstdprlm )|*.esspec; *.esstdspec; *.esprlm; *.esstdprlm |"
        strFilterText &= "Scheduler files (*.sdl; *.plm)|*.sdl; *.plm|"
        strFilterText &= "Preliminaries files (*.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm)|*.plm; *.prlm; *.stdprlm; *.esprlm; *.esstdprlm; *.lprlm; *.lstdprlm"
        objFileDialog.Filter = strFilterText

        If objFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The folder of the chosen file is stored so the next dialog starts there.
            My.Settings.strFilePath = My.Computer.FileSystem.GetParentPath(objFileDialog.FileName)
            Return objFileDialog.FileName
        Else
            ' A cancelled dialog returns an empty string, never Nothing.
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Launches a new instance of NBS with the specified document.
    ''' </summary>
    ''' <param name="filepath">The path of the document to be opened.</param>
    ''' <returns>True or False depending on whether the function is successful.</returns>
    Public Function LaunchSpecification(ByVal filepath As String) As Boolean
        ' Empty group, section key and number are passed, so no clause is targeted.
        Return modAnnot.LaunchSpecificationAtClause(filepath, "", "", "")
    End Function

    ''' <summary>
    ''' Launches a new instance of NBS with the specified document and sets the focus
    ''' on the clause containing the given Annotation object.
    ''' </summary>
    ''' <returns>True or False depending on whether the function is successful.</returns>
    Public Function LaunchSpecification(ByVal filepath As String, ByVal objAnn As MineVel.Annotation) As Boolean
        ' A Nothing annotation launches the document the same way as the overload with no
        ' clause.
        If Not objAnn Is Nothing Then
            Return modAnnot.LaunchSpecificationAtClause(filepath, objAnn.Group, objAnn.SectionKey, objAnn.Number)
        Else
            Return modAnnot.LaunchSpecificationAtClause(filepath, "", "", "")
        End If
    End Function

    ''' <summary>
    ''' Corresponds to the description given by the [Guidance] button on the RMA toolbar.
    ''' </summary>
    Public Sub ShowGuidance(ByVal filepath As String)
        Dim objFrm As New frmAnnotationPicker
        objFrm.SpecificationPath = filepath

        ' The ViewTab value is the only difference between the Guidance, Manufacturers' Info
        ' and annotation dialogs.
        objFrm.acQuavovexMain.InitForShowOnceApp(ucAnnotationControl.ViewTab.Guidance, Nothing)
        objFrm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Corresponds to the description given by the [Guidance] button on the RMA toolbar.
    ''' </summary>
    Public Sub ShowGuidance(ByVal filepath As String, ByVal objAnn As MineVel.Annotation)
        Dim objFrm As New frmAnnotationPicker
        objFrm.SpecificationPath = filepath

        objFrm.acQuavovexMain.InitForShowOnceApp(ucAnnotationControl.ViewTab.Guidance, objAnn)
        objFrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Corresponds to the description given by the [Manufacturers' Info] button on the RMA toolbar.
    ''' </summary>
    Public Sub ShowManufacturersInfo(ByVal filepath As String)
        Dim objFrm As New frmAnnotationPicker
        objFrm.SpecificationPath = filepath

        objFrm.acQuavovexMain.InitForShowOnceApp(ucAnnotationControl.ViewTab.ManufacturersInfo, Nothing)
        objFrm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Corresponds to the description given by the [Manufacturers' Info] button on the RMA toolbar.
    ''' </summary>
    Public Sub ShowManufacturersInfo(ByVal filepath As String, ByVal objAnn As MineVel.Annotation)
        Dim objFrm As New frmAnnotationPicker
        objFrm.SpecificationPath = filepath
        objFrm.acQuavovexMain.InitForShowOnceApp(ucAnnotationControl.ViewTab.ManufacturersInfo, objAnn)
        objFrm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Produces a standard NBS XML Report for the passed in annotations.
    ''' </summary>
    Public Sub DisplayReport(ByVal strSpecFileLocation As String, ByVal strModelFileLocation As String, ByVal objAnnotations As MineVel.Annotations)
        Dim objReport As New frmReport
        ' This overload hands the annotation objects directly to the report form. The other
        ' overload passes a path to an XML report instead.
        objReport.Init(strSpecFileLocation, strModelFileLocation, objAnnotations)
        objReport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Produces a report for the selected annotations in the same fashion as the other overloaded DisplayReport method
    ''' </summary>
    Public Sub DisplayReport(ByVal strSpecFileLocation As String, ByVal strModelFileLocation As String, ByVal strXmlReportLocation As String)
        Dim objReport As New frmReport
        objReport.Init(strSpecFileLocation, strModelFileLocation, strXmlReportLocation)
        objReport.ShowDialog()

    End Sub

    ''' <summary>
    ''' This function provides an interface for updating the current annotation data objects with the current NBS document's values,
    ''' given a set of annotations.
    ''' </summary>
    Public Sub UpdateAnnotations(ByVal strFileName As String, ByRef objAnnotations As MineVel.Annotations)
        ' The document type is decided from the file name alone, and it selects both the
        ' reader class and the attribute used for matching.
        Dim eType As modAnnot.FileTypes = modAnnot.GetDocType(strFileName)
        Dim objDoc As iQUAVOVEXDoc
        Dim blnIsCreateFile As Boolean = False
        Dim blnIsSchedFile As Boolean = False
        Select Case eType
            Case modAnnot.FileTypes.Scheduler
                objDoc = New clsSchedDoc(strFileName)
                If Not objDoc.OpenDoc() Then
                    Return
                End If
                blnIsSchedFile = True
            Case modAnnot.FileTypes.Specifier
                objDoc = New clsSpecDoc(strFileName)
                ' If a Scheduler, Specifier or Create document fails to open, the method returns
                ' before the loop, so every annotation keeps its previous titles.
                If Not objDoc.OpenDoc() Then
                    Return
                End If
            Case modAnnot.FileTypes.QUAVOVEXCreate
                objDoc = New clsCreateDoc(strFileName)
                Dim blnOpened As Boolean = objDoc.OpenDoc()
                blnIsCreateFile = True
                If Not blnOpened Then
                    Return
                End If
            Case Else
                objDoc = New clsSpecDoc(strFileName)
        End Select

        ' The tree XML is taken before CloseDoc, and every lookup below runs against this copy
        ' rather than the open document.
        Dim xmlDom As System.Xml.XmlDocument = objDoc.GetTreeFormatXML()
        objDoc.CloseDoc()

        Dim objAnnot As MineVel.Annotation
        ' Annotations are updated in place on the caller's collection. An empty collection
        ' does nothing once the document has been read.
        For ix As Integer = 0 To objAnnotations.Count - 1

            objAnnot = objAnnotations.Item(ix)

            Dim strMatchStr As String = ""
            strMatchStr = objAnnot.HiddenNumber
            Dim updateValue As Boolean = True
            Dim xElem As System.Xml.XmlElement = GetCurrentAnnotationNode(blnIsSchedFile, xmlDom, strMatchStr, blnIsCreateFile)
            If xElem Is Nothing Then
                updateValue = False
            ElseIf xElem.GetAttribute("Status") = "30" Then
                updateValue = False
            End If

            If updateValue Then
                objAnnot.NBSTitle = xElem.GetAttribute("Title").TrimEnd()
                ' CopyText is trimmed and then passed through FormatDisplayString. NBSTitle
                ' gets only the trim.
                objAnnot.DisplayTitle = xElem.GetAttribute("CopyText").TrimEnd()
                objAnnot.DisplayTitle = modAnnot.FormatDisplayString(objAnnot.DisplayTitle)
            Else
                ' Titles are blanked rather than left as they were, so the caller can tell
                ' which annotations no longer resolve in the document.
                objAnnot.NBSTitle = ""
                objAnnot.DisplayTitle = ""
            End If
        Next

    End Sub

#Region " Update annotations "

    Private Function GetCurrentAnnotationNode(ByVal bIsScheduler As Boolean, ByVal xmlDom As System.Xml.XmlDocument, ByVal uniqueId As String, ByVal IsCreate As Boolean) As System.Xml.XmlElement
        'Using the xml document provided the name of this annotation is found.
        'the name will either be of the form 65_2269 in the case of scheduler or create
        ' or a_Drs_65_65433176 in the case of specifier
        Dim xNoteElement As System.Xml.XmlElement
        ' Scheduler and Create trees carry the identifier in Code, and all other documents
        ' carry it in reportCode. Only the first matching node anywhere in the tree is used.
        If bIsScheduler Or IsCreate Then
            xNoteElement = CType(xmlDom.SelectSingleNode("//TreeNode[@Code=" & XPathLiteral(uniqueId) & "]"), System.Xml.XmlElement)
        Else
            xNoteElement = CType(xmlDom.SelectSingleNode("//TreeNode[@reportCode=" & XPathLiteral(uniqueId) & "]"), System.Xml.XmlElement)
        End If
        GetCurrentAnnotationNode = xNoteElement
    End Function

    ''' <summary>
    ''' Builds an XPath 1.0 string literal, which has no escape character. A value without
    ''' single quotes is wrapped in single quotes, and one without double quotes in double
    ''' quotes. A value with both is split into a concat() call, so a'b"c becomes
    ''' concat('a',"'",'b"c').
    ''' </summary>
    Private Shared Function XPathLiteral(ByVal value As String) As String
        ' Nothing is treated as an empty string, so the query then matches only nodes whose
        ' attribute is empty.
        If value Is Nothing Then value = ""
        If Not value.Contains("'") Then Return "'" & value & "'"
        If Not value.Contains("""") Then Return """" & value & """"
        Return "concat('" & value.Replace("'", "',""'"",'") & "')"
    End Function

#End Region

    ''' <summary>
    ''' After this handler runs, m_frmAnnot is Nothing and must not be used again without being
    ''' recreated.
    ''' </summary>
    Private Sub m_frmAnnot_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles m_frmAnnot.FormClosed
        m_frmAnnot.Dispose()
        m_frmAnnot = Nothing
    End Sub

    ''' <summary>
    ''' The schema text is returned from the embedded resources and is not read from disk.
    ''' </summary>
    Public Shared Function XSD_NBSReport() As String
        Return My.Resources.XSD_NBSReport
    End Function

    Public Shared Function XSD_NBSCommands() As String
        Return My.Resources.XSD_NBSCommands
    End Function

    Public Shared Function XSD_NBSResults() As String
        Return My.Resources.XSD_NBSResults
    End Function

#Region " Public consts "

    ''' <summary>
    ''' These GUIDs identify the COM class, interface and events. Changing them breaks existing
    ''' COM clients that were registered against them.
    ''' </summary>
    Public Const ClassId As String = "9cb9426b-4380-4eff-81fb-ce888bd96ea6"
    Public Const InterfaceId As String = "7e5f8977-d38b-4b46-81ce-459cc0517280"
    Public Const EventsId As String = "3b6d498d-bce3-4ffb-92d2-cecb9786bc6c"

#End Region

End Class
