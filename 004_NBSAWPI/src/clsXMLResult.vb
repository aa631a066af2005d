Imports System.Xml
Imports System.Text
Imports MineVel
''' <summary>
''' Each instance holds one in-memory result document. Every Write method appends to it and rewrites
''' the whole file, so a new instance replaces whatever an earlier one saved.
''' </summary>
Public Class clsXMLResult

    Private m_xmlResultFile As XmlDocument
    Sub New()

        ' Create an empty results file
        m_xmlResultFile = New XmlDocument

        ' Create a new XML document
        Dim sbResult As New StringBuilder
        ' XmlDocument.Save writes using the declared encoding, so the file is written as
        ' windows-1252, not UTF-8.
        sbResult.AppendLine("<?xml version=""1.0"" encoding=""windows-1252""?>")
        sbResult.AppendLine("<nbsResult xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""  parent=""" & ReturnApplicationName() & """ version=""" & ReturnApplicationVersion() & """>")
        sbResult.AppendLine("</nbsResult>")
        m_xmlResultFile.LoadXml(sbResult.ToString)


    End Sub


    ''' <summary>
    ''' Wraps the single annotation in its own command element before appending it to the root.
    ''' </summary>
    Public Sub WriteAnnotationResult(ByVal objAnnotation As Annotation)

        ' Just add a chuck of XML to the file
        Dim xmlAnnotation As XmlElement = ReturnAnnotationResultXmlFromObject(m_xmlResultFile, objAnnotation)

        ' Append the created element to the results
        m_xmlResultFile.DocumentElement.AppendChild(xmlAnnotation)

        ' Save the results file 
        m_xmlResultFile.Save(g_strResultsFileLocation)

        ValidateResultsFileAgainstSchema(m_xmlResultFile)

    End Sub

   
    Public Sub WriteAnnotationsResult(ByVal objAnnotations As Annotations)

        ' Just add a chuck of XML to the file
        Dim xmlCommandElement As XmlElement = m_xmlResultFile.CreateElement(g_strCommandElementName)
        ' The integer 1 becomes the attribute string "1", the same value the other Write methods
        ' set.
        xmlCommandElement.SetAttribute("commandID", 1)

        ' Append the created element to the results
        m_xmlResultFile.DocumentElement.AppendChild(xmlCommandElement)

        ' Add the element to contain the annotations
        Dim xmlAnnotationsElement As XmlElement = m_xmlResultFile.CreateElement("annotations")
        xmlCommandElement.AppendChild(xmlAnnotationsElement)

        ' Add the annotations
        Dim objAnnotation As Annotation
        ' With a count of zero the loop does not run, and the command still holds an empty
        ' annotations element.
        For intIndex As Integer = 0 To objAnnotations.Count - 1 Step 1

            objAnnotation = objAnnotations.Item(intIndex)

            ' Just add a chuck of XML to the file
            Dim xmlAnnotation As XmlElement = ReturnAnnotationXmlFromObject(m_xmlResultFile, objAnnotation)
            xmlAnnotationsElement.AppendChild(xmlAnnotation)

        Next

        ' Save the results file 
        m_xmlResultFile.Save(g_strResultsFileLocation)

        ValidateResultsFileAgainstSchema(m_xmlResultFile)
    End Sub

    ''' <summary>
    ''' The returned command element is not yet attached; the caller appends it to the root.
    ''' </summary>
    Private Function ReturnAnnotationResultXmlFromObject(xmlDom As XmlDocument, objAnnotation As Annotation) As XmlElement

        ' First create a command element
        Dim xmlCommandElement As XmlElement = m_xmlResultFile.CreateElement(g_strCommandElementName)
        xmlCommandElement.SetAttribute("commandID", 1)

        ' Now create the annotation element
        Dim xmlAnnotation As XmlElement = ReturnAnnotationXmlFromObject(m_xmlResultFile, objAnnotation)

        ' Append the annotation and return the command
        xmlCommandElement.AppendChild(xmlAnnotation)

        Return xmlCommandElement

    End Function

    ''' <summary>
    ''' Child names are checked against the results schema on every save, so renaming one here makes
    ''' that check throw. Group is written as section, SectionKey as code and DisplayTitle as
    ''' originalDisplayTitle.
    ''' </summary>
    Private Function ReturnAnnotationXmlFromObject(xmlDom As XmlDocument, objAnnotation As Annotation) As XmlElement


        Dim xmlAnnotation As XmlElement = m_xmlResultFile.CreateElement("annotation")

        CreateAndAppendChild("section", objAnnotation.Group, xmlAnnotation)

        CreateAndAppendChild("code", objAnnotation.SectionKey, xmlAnnotation)

        CreateAndAppendChild("number", objAnnotation.Number, xmlAnnotation)

        CreateAndAppendChild("revision", objAnnotation.Revision, xmlAnnotation)

        CreateAndAppendChild("nbsTitle", objAnnotation.NBSTitle, xmlAnnotation)

        CreateAndAppendChild("hiddenNumber", objAnnotation.HiddenNumber, xmlAnnotation)

        CreateAndAppendChild("originalDisplayTitle", objAnnotation.DisplayTitle, xmlAnnotation)

        CreateAndAppendChild("modelDisplayTitle", objAnnotation.ModelDisplayTitle, xmlAnnotation)

        ' CInt of a Boolean gives -1 for True and 0 for False, so this element holds "-1" or "0".
        CreateAndAppendChild("hasBeenReassigned", CInt(objAnnotation.HasBeenReassigned), xmlAnnotation)

        Return xmlAnnotation

    End Function

    ''' <summary>
    ''' The flag goes beside the result file, e.g. C:\Jobs\NBSResult.xml gives C:\Jobs\NBSFlag.txt.
    ''' </summary>
    Private Sub CreateSignalFile()
        Dim fi As New IO.FileInfo(g_strResultsFileLocation)

        SaveTextToFile("Complete", fi.DirectoryName & "\NBSFlag.txt")
    End Sub

    ''' <summary>
    ''' Exceptions stop here, and a failure shows only as a False return. The writer replaces any
    ''' existing file.
    ''' </summary>
    Private Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String) As Boolean
        Dim bResult As Boolean = False

        Try

            Dim objWriter As New System.IO.StreamWriter(FullPath)
            objWriter.Write(strData)
            objWriter.Close()
            bResult = True 'If it got this far, there were no issues

        Catch Ex As Exception
            'Error saving file
            bResult = False
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Uses the element name selectSpecification rather than the shared command element name, and
    ''' holds the chosen path in nbsPath.
    ''' </summary>
    Public Sub WriteSpecificationResult(ByVal filePath As String)
        ' Just add a chuck of XML to the file
        Dim xmlCommandElement As XmlElement = m_xmlResultFile.CreateElement("selectSpecification")
        xmlCommandElement.SetAttribute("commandID", "1")

        ' Append the created element to the results
        m_xmlResultFile.DocumentElement.AppendChild(xmlCommandElement)

        CreateAndAppendChild("nbsPath", filePath, xmlCommandElement)

        ' Save the results file 
        m_xmlResultFile.Save(g_strResultsFileLocation)

        ValidateResultsFileAgainstSchema(m_xmlResultFile)

    End Sub

    ''' <summary>
    ''' Startup calls this on its error paths, so any exception here, including a failed schema
    ''' check, goes to a message box instead of being rethrown.
    ''' </summary>
    Public Sub WriteCloseResult(Optional errorCode As NBSErrorCodes = NBSErrorCodes.noError, Optional errorDetails As String = "")
        ' Just add a chuck of XML to the file
        Try
            Dim xmlCommandElement As XmlElement = m_xmlResultFile.CreateElement(g_strCommandElementName)
            xmlCommandElement.SetAttribute("commandID", "1")

            ' Append the created element to the results
            m_xmlResultFile.DocumentElement.AppendChild(xmlCommandElement)

            If errorCode <> NBSErrorCodes.noError Then
                ' ToString gives the enum member name, e.g. "badXML", not its number.
                xmlCommandElement.SetAttribute("error", errorCode.ToString)
                xmlCommandElement.SetAttribute("errorDetails", errorDetails)
            End If

            ' Save the results file 
            m_xmlResultFile.Save(g_strResultsFileLocation)

            ValidateResultsFileAgainstSchema(m_xmlResultFile)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' InnerText escapes markup characters, so values are stored as plain text. Non-string values
    ''' arrive already converted by the String parameter.
    ''' </summary>
    Private Sub CreateAndAppendChild(ByVal strName As String, ByVal strValue As String, ByVal xmlParent As XmlElement)

        ' create a field element
        Dim xmlField As XmlElement = m_xmlResultFile.CreateElement(strName)

        ' the column name value
        xmlField.InnerText = strValue

        ' append the element
        xmlParent.AppendChild(xmlField)
    End Sub

    Private Function ReturnApplicationName() As String
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    End Function

    Private Function ReturnApplicationVersion() As String
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Function

    ''' <summary>
    ''' The check reads a copy saved as the results path plus ".tmp", e.g. NBSResult.xml.tmp. The
    ''' flag file is written last, only after the schema check passes.
    ''' </summary>
    Private Sub ValidateResultsFileAgainstSchema(objXmlResults As XmlDocument)
        ' Validate the file against the schema
        Dim strTempFileLocation As String = g_strResultsFileLocation & ".tmp"

        objXmlResults.Save(strTempFileLocation)

        Dim strError As String = ValidateXML(strTempFileLocation, AnnotationManager.XSD_NBSResults())

        ' A non-empty string is the validation error. Throwing here leaves the .tmp copy on disk
        ' and skips the flag file, although NBSResult.xml has already been saved.
        If strError <> "" Then
            Throw New Exception(strError)
        End If

        Try
            ' Delete the temporary results file
            If IO.File.Exists(strTempFileLocation) Then
                ' A failed delete is ignored so that it cannot stop the flag file from being
                ' written.
                IO.File.Delete(strTempFileLocation)
            End If

        Catch ex As Exception

        End Try

        ' Create the signal file
        CreateSignalFile()
       
    End Sub

End Class
