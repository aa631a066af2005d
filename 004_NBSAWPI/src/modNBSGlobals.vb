Imports System.IO
Imports MineVel

''' <summary>
''' The state of one run: the command read from the command file (SetGlobalVariables) and the
''' result file it answers in.
''' </summary>
Public Module modNBSGlobals

    Public Enum NBSCommandType
        SelectSpecification
        DisplayClause
        RetrieveClause
        DisplayReport
    End Enum

    ''' <summary>The codes a result's error attribute carries (by name).</summary>
    Public Enum NBSErrorCodes
        noError
        badXML
        userCancelled
        specificationNotFound
        undefined
    End Enum

    Private Const CAPTION As String = "Annotator API"

    ''' <summary>NBSResult.xml beside the command file; set first thing at startup.</summary>
    Public g_strResultsFileLocation As String = ""
    ''' <summary>The command element's name, used for the result element; "command" until read.</summary>
    Public g_strCommandElementName As String = "command"
    Public g_nbsCommandType As NBSCommandType
    ''' <summary>The document the command works on (nbsPath).</summary>
    Public g_strNBSLocation As String = ""
    ''' <summary>The model the annotations belong to (modelPath), for the report.</summary>
    Public g_strModelLocation As String = ""
    Public g_objAnnotation As Annotation
    Public g_objAnnotations As New Annotations

    Public Sub ShowErrorMessage(ByVal strMessage As String)
        MessageBox.Show(strMessage, CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>Checks an XML file against schema text; "" when it passes (MineVel's check).</summary>
    Public Function ValidateXML(ByVal strXMLFile As String, ByVal strXSDContent As String) As String
        Return MineVel.modAnnot.ValidateXML(strXMLFile, strXSDContent)
    End Function

    ''' <summary>
    ''' Reads a command file that has passed XSD_NBSCommands: &lt;nbsCommand&gt; holding one of
    ''' selectSpecification, displayClause, retrieveClause or displayReport, with the optional
    ''' nbsPath, modelPath, annotation and annotations.
    ''' </summary>
    Public Sub SetGlobalVariables(ByVal strCommandFile As String)
        Dim xmlCommand As New Xml.XmlDocument
        xmlCommand.XmlResolver = Nothing
        xmlCommand.Load(strCommandFile)

        Dim xmlElem As Xml.XmlElement = CType(xmlCommand.DocumentElement.SelectSingleNode("*"), Xml.XmlElement)
        g_strCommandElementName = xmlElem.Name
        Select Case xmlElem.Name
            Case "selectSpecification" : g_nbsCommandType = NBSCommandType.SelectSpecification
            Case "displayClause" : g_nbsCommandType = NBSCommandType.DisplayClause
            Case "retrieveClause" : g_nbsCommandType = NBSCommandType.RetrieveClause
            Case "displayReport" : g_nbsCommandType = NBSCommandType.DisplayReport
        End Select

        g_strNBSLocation = ChildText(xmlElem, "nbsPath")
        g_strModelLocation = ChildText(xmlElem, "modelPath")

        g_objAnnotation = Nothing
        Dim xmlAnn As Xml.XmlElement = CType(xmlElem.SelectSingleNode("annotation"), Xml.XmlElement)
        If xmlAnn IsNot Nothing Then g_objAnnotation = Annotation.FromXml(xmlAnn)

        g_objAnnotations = New Annotations
        For Each xmlItem As Xml.XmlElement In xmlElem.SelectNodes("annotations/annotation")
            g_objAnnotations.Add(Annotation.FromXml(xmlItem))
        Next
    End Sub

    Private Function ChildText(ByVal xmlElem As Xml.XmlElement, ByVal strName As String) As String
        Dim xmlChild As Xml.XmlNode = xmlElem.SelectSingleNode(strName)
        If xmlChild Is Nothing Then Return ""
        Return xmlChild.InnerText
    End Function

End Module
