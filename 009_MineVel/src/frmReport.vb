Imports System.IO

''' <summary>
''' The annotations report: each annotation of a model with its title in the model, its title
''' in the document, and whether it no longer resolves or has been reassigned.
''' </summary>
Public Class frmReport

    Private m_strSpecFileLocation As String = ""
    Private m_strModelFileLocation As String = ""
    Private m_objAnnotations As New Annotations

    ''' <summary>Reports the annotations handed in.</summary>
    Public Sub Init(ByVal strSpecFileLocation As String, ByVal strModelFileLocation As String, ByVal objAnnotations As Annotations)
        m_strSpecFileLocation = strSpecFileLocation
        m_strModelFileLocation = strModelFileLocation
        If objAnnotations IsNot Nothing Then m_objAnnotations = objAnnotations
        FillReport()
    End Sub

    ''' <summary>
    ''' Reports the annotations of a report file (XSD_NBSReport). A file that fails the schema
    ''' is reported in the form's status line and gives an empty report.
    ''' </summary>
    Public Sub Init(ByVal strSpecFileLocation As String, ByVal strModelFileLocation As String, ByVal strXmlReportLocation As String)
        Dim objAnnotations As New Annotations
        Dim strError As String = modAnnot.ValidateXML(strXmlReportLocation, AnnotationManager.XSD_NBSReport())
        If strError = "" Then
            Dim xmlReport As New Xml.XmlDocument
            xmlReport.XmlResolver = Nothing
            xmlReport.Load(strXmlReportLocation)
            For Each xmlAnn As Xml.XmlElement In xmlReport.SelectNodes("/nbsReport/annotations/annotation")
                objAnnotations.Add(Annotation.FromXml(xmlAnn))
            Next
        End If
        Init(strSpecFileLocation, strModelFileLocation, objAnnotations)
        If strError <> "" Then lblFiles.Text = "The report file could not be read: " & strError
    End Sub

    Private Sub FillReport()
        lblFiles.Text = "Document: " & Path.GetFileName(m_strSpecFileLocation) & "    Model: " & Path.GetFileName(m_strModelFileLocation)
        lvReport.BeginUpdate()
        lvReport.Items.Clear()
        For ix As Integer = 0 To m_objAnnotations.Count - 1
            Dim objAnn As Annotation = m_objAnnotations.Item(ix)
            Dim strStatus As String = ""
            If objAnn.NBSTitle = "" Then
                strStatus = "Not found in the document"
            ElseIf objAnn.HasBeenReassigned Then
                strStatus = "Reassigned"
            End If
            Dim lvi As New ListViewItem(New String() {objAnn.Group, objAnn.SectionKey, objAnn.Number, _
                objAnn.ModelDisplayTitle, objAnn.DisplayTitle, objAnn.NBSTitle, strStatus})
            lvReport.Items.Add(lvi)
        Next
        lvReport.EndUpdate()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
