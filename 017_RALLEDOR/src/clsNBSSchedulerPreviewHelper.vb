' Builds an HTML preview for a scheduler document kept in a structured-storage file.
' GeneratePreviewHTML needs both the document and a node tag, set through the constructor or the
' write-only properties, and picks a path by the document's file type. For schedules, the summary
' XML is filled with each Construction's text read from its own stream. For prelims, a summary XML
' and a data XML are read from two streams and their clauses are merged by key. Either result runs
' through an embedded XSLT and comes back as a memory stream positioned at its start.
Option Explicit On

Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Windows.Forms
Imports System.IO
Imports Desaware.StorageTools.dwStg
Imports System.Runtime.InteropServices
<ComVisible(False)> _
Friend Class clsQUAVOVEXSchedulerPreviewHelper

#Region "Private Variables"

    ''' <summary>
    ''' Source of the file name, file type and summary XML used by every preview path.
    ''' </summary>
    Private m_objNBSDocument As clsQUAVOVEXDocument
    ''' <summary>
    ''' Only checked for Nothing here, as a precondition for producing a preview.
    ''' </summary>
    Private m_objCurrentNodeTag As clsNodeTag

#End Region

#Region "Proprties"

    Friend WriteOnly Property NBSDocument() As clsQUAVOVEXDocument
        Set(ByVal value As clsQUAVOVEXDocument)
            m_objNBSDocument = value
        End Set
    End Property

    Friend WriteOnly Property NodeTag() As clsNodeTag
        Set(ByVal value As clsNodeTag)
            m_objCurrentNodeTag = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    Friend Sub New(ByVal objNBSDocument As clsQUAVOVEXDocument, ByVal objNodeTag As clsNodeTag)
        m_objNBSDocument = objNBSDocument
        m_objCurrentNodeTag = objNodeTag
    End Sub

    Friend Sub New()
        m_objNBSDocument = Nothing
        m_objCurrentNodeTag = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when a document is held and its file name matches exactly; in every other
    ''' case the function falls through and returns the default False.
    ''' </summary>
    Friend Function CheckIsSameDocument(ByVal strFilename As String) As Boolean
        If m_objNBSDocument IsNot Nothing AndAlso strFilename = m_objNBSDocument.FileName Then
            Return True
        End If
    End Function

    Friend Function GeneratePreviewHTML() As MemoryStream

        ' Without both a document and a node tag there is nothing to preview, so the caller gets
        ' Nothing.
        If m_objCurrentNodeTag Is Nothing OrElse m_objNBSDocument Is Nothing Then Return Nothing

        ' File types other than these two match no case, so the function returns Nothing.
        Select Case m_objNBSDocument.FileType
            Case clsQUAVOVEXDocument.FileTypes.SchedulerSchedule
                Return GenerateSchedulerPreview()
            Case clsQUAVOVEXDocument.FileTypes.SchedulerPrelims
                Return GenerateSchedulerPrelimsPreview()
        End Select

    End Function

#End Region

    ''' <summary>
    ''' Opens the storage file exclusively and walks down to the path
    ''' Schedules/default/ConstructionStore, where each Construction's content sits in a stream
    ''' named by that element's ID.
    ''' </summary>
    Private Function GenerateSchedulerPreview() As MemoryStream

        'Create new xml document
        Dim objDOMSourceNBSDoc As New XmlDocument

        'create new instance of storage class
        Dim objStorageClass As New dwStorageClass

        'Get the Full Document in XML format
        objDOMSourceNBSDoc = m_objNBSDocument.GetSummaryXml()

        ' open the existing schedule document
        Dim objRootStorage As dStorage = objStorageClass.OpenStorageFile(m_objNBSDocument.FileName, STGM.STGM_SHARE_EXCLUSIVE)
        Dim objSchedsStorage As dStorage = Nothing
        Dim objSchedGroupStorage As dStorage = Nothing
        Dim objConstructionStore As dStorage = Nothing
        ' The Finally releases every storage that was opened, whether or not the transform
        ' succeeds.
        Try
        objSchedsStorage = objRootStorage.OpenStorage("Schedules", STGM.STGM_SHARE_EXCLUSIVE)
        objSchedGroupStorage = objSchedsStorage.OpenStorage("default", STGM.STGM_SHARE_EXCLUSIVE)
        objConstructionStore = objSchedGroupStorage.OpenStorage("ConstructionStore", STGM.STGM_SHARE_EXCLUSIVE)

        'get the Construction attribute key in the Xml
        Dim varValue As Object
        Dim strBuffer As String
        Dim strConstructionValue, strKey As String
        strKey = ""

        ' Each Construction element's ID attribute names its stream. If the attribute is missing
        ' or the stream cannot be opened or read, the exception is swallowed and that element
        ' keeps its original content.
        For Each ojbXmlNode As XmlNode In objDOMSourceNBSDoc.SelectNodes("//Construction")
            Dim objStream As dStream = Nothing
            Try
                strKey = ojbXmlNode.Attributes.GetNamedItem("ID").InnerText
                objStream = objConstructionStore.OpenStream(strKey, STGM.STGM_SHARE_EXCLUSIVE)

                Dim lngStaticNull As New Long

                varValue = lngStaticNull
                ' A length value read at offset 0 sets the buffer size; for example, a length of
                ' 120 gives a buffer of 120 spaces, which Get then fills with the stored text.
                objStream.VariantGet(0, varValue)

                strBuffer = New String(" "c, CInt(varValue))
                objStream.Get(-1, strBuffer)
                strConstructionValue = strBuffer.ToString
                ' The stored text carries its own Construction wrapper. Stripping it keeps the
                ' element from nesting inside itself: "<Construction><p>x</p></Construction>"
                ' becomes "<p>x</p>".
                strConstructionValue = strConstructionValue.Replace("<Construction>", "")
                strConstructionValue = strConstructionValue.Replace("</Construction>", "")
                ojbXmlNode.InnerXml = strConstructionValue

            Catch ex As Exception

            Finally
                ' The stream is released on every iteration, so a failed read does not hold the
                ' stream open for the next key.
                If objStream IsNot Nothing Then objStream.Finalize()
            End Try
        Next

        'Transforming xml documents
        Dim objTransform As XslCompiledTransform
        objTransform = New XslCompiledTransform
        objTransform.Load(XmlReader.Create(New StringReader(My.Resources.QUAVOVEXSched_XMLToHtml)))

        Dim memStreamXML As New MemoryStream()
        ' The writer is flushed but not closed, because closing it would also close the memory
        ' stream that is returned. Output uses the system's default ANSI encoding.
        Dim strmWrtrXML As New StreamWriter(memStreamXML, System.Text.Encoding.Default)

        objTransform.Transform(objDOMSourceNBSDoc, Nothing, strmWrtrXML)
        strmWrtrXML.Flush()
        ' Rewinding lets the caller read the HTML from the beginning.
        memStreamXML.Seek(0, SeekOrigin.Begin)


        Return memStreamXML
        Finally
            'Close storage
            If objConstructionStore IsNot Nothing Then objConstructionStore.Finalize()
            ' Storages are released innermost first, with the root last.
            objConstructionStore = Nothing
            If objSchedGroupStorage IsNot Nothing Then objSchedGroupStorage.Finalize()
            objSchedGroupStorage = Nothing
            If objSchedsStorage IsNot Nothing Then objSchedsStorage.Finalize()
            objSchedsStorage = Nothing
            objRootStorage.Finalize()
            objRootStorage = Nothing

            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Reads two streams under the Prelims storage: summaryStream, which drives the output, and
    ''' default, which holds the full clause data. The two are then merged by clause key.
    ''' </summary>
    Private Function GenerateSchedulerPrelimsPreview() As MemoryStream
        'Create new xml documents
        Dim objSummaryDoc As New XmlDocument
        Dim objLoadDoc As New XmlDocument
        Dim objXmlNode As XmlNode
        Dim strKey As String
        strKey = ""

        'create new instance of storage class
        Dim objStorageClass As New dwStorageClass

        ' open the existing schedule document
        Dim objRootStorage As dStorage = objStorageClass.OpenStorageFile(m_objNBSDocument.FileName, STGM.STGM_SHARE_EXCLUSIVE)
        Dim objPrelimGroupStorage As dStorage = Nothing
        Dim objSummaryStream As dStream = Nothing
        Dim objLoadStream As dStream = Nothing
        Try
        objPrelimGroupStorage = objRootStorage.OpenStorage("Prelims", STGM.STGM_SHARE_EXCLUSIVE)
        objSummaryStream = objPrelimGroupStorage.OpenStream("summaryStream", STGM.STGM_SHARE_EXCLUSIVE)

        'read the summary stream
        Dim values As Object
        Dim strBuffer As String
        Dim lngNull As New Long
        values = lngNull
        objSummaryStream.VariantGet(0, values)
        strBuffer = New String(" "c, CInt(values))
        objSummaryStream.Get(-1, strBuffer)
        objSummaryStream.Finalize()
        objSummaryStream = Nothing

        ' LoadXml throws on malformed text. The exception passes through the Finally, which still
        ' releases the storage.
        objSummaryDoc.LoadXml(strBuffer.ToString)                 'Summary Document

        'read the data stream
        objLoadStream = objPrelimGroupStorage.OpenStream("default", STGM.STGM_SHARE_EXCLUSIVE)
        lngNull = New Long
        values = lngNull
        objLoadStream.VariantGet(0, values)
        strBuffer = New String(" "c, CInt(values))
        objLoadStream.Get(-1, strBuffer)
        objLoadStream.Finalize()
        objLoadStream = Nothing

        'load the main xml document
        Dim strData As String
        strData = strBuffer.ToString
        Dim strXmlDeclaration As String
        ' Only this exact declaration text is removed before parsing; a declaration with other
        ' attributes stays in the string.
        If strData.Contains("<?xml version=""1.0""?>") Then
            strXmlDeclaration = "<?xml version=""1.0""?>"
            strData = strData.Replace(strXmlDeclaration, "")
        End If
        'Load the remaining data
        objLoadDoc.LoadXml(strData)                'Actual Data

        Finally
            If objSummaryStream IsNot Nothing Then objSummaryStream.Finalize()
            If objLoadStream IsNot Nothing Then objLoadStream.Finalize()
            'Close the document
            If objPrelimGroupStorage IsNot Nothing Then objPrelimGroupStorage.Finalize()
            objRootStorage.Finalize()
        End Try
        ' Both XML documents are in memory by this point, so the storage file is already closed
        ' before the merge runs.
        GC.Collect()
        Dim objNode As XmlElement
        ' For each summary Clause, a data Clause with the same key attribute replaces the summary
        ' clause's inner XML. A key with no match leaves the summary clause unchanged.
        For Each objNode In objSummaryDoc.SelectNodes("//Clause")
            Try
                strKey = objNode.GetAttribute("key")
                ' The key is placed between single quotes in the XPath. A key containing an
                ' apostrophe makes the query throw, and the Catch then skips that clause.
                objXmlNode = objLoadDoc.SelectSingleNode("//Clause[@key='" & strKey & "']")
                If Not objXmlNode Is Nothing Then
                    objNode.InnerXml = objXmlNode.InnerXml
                End If
            Catch ex As Exception

            End Try
        Next

        'Transforming xml documents
        Dim objTransform As XslCompiledTransform
        objTransform = New XslCompiledTransform
        objTransform.Load(XmlReader.Create(New StringReader(My.Resources.QUAVOVEXPrelim_XMLToHtml)))

        Dim memStreamXML As New MemoryStream()
        Dim strmWrtrXML As New StreamWriter(memStreamXML, System.Text.Encoding.Default)

        ' Only the merged summary document is transformed; clauses in the data document that have
        ' no summary entry do not appear in the output.
        objTransform.Transform(objSummaryDoc, Nothing, strmWrtrXML)
        strmWrtrXML.Flush()
        memStreamXML.Seek(0, SeekOrigin.Begin)

        Return memStreamXML

    End Function

End Class
