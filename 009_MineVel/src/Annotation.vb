''' <summary>
''' One annotation: the reference to a clause (or other item) of a specification, schedule,
''' cost-tracking sheet or job file, as the picker hands it back and as callers keep it.
''' </summary>
<Serializable()> _
Partial Public Class Annotation
    Public Property Group As String = ""
    Public Property SectionKey As String = ""
    Public Property Number As String = ""
    Public Property Revision As String = ""
    ''' <summary>Group_SectionKey_Number for clauses; the key matched by UpdateAnnotations.</summary>
    Public Property HiddenNumber As String = ""
    ''' <summary>The item's title in the document, as last read by UpdateAnnotations.</summary>
    Public Property NBSTitle As String = ""
    ''' <summary>The item's title when the annotation was picked.</summary>
    Public Property QUAVOVEXTitle As String = ""
    Public Property DisplayTitle As String = ""
    Public Property ModelDisplayTitle As String = ""
    Public Property HasBeenReassigned As Boolean
End Class

''' <summary>
''' The annotations a caller hands to UpdateAnnotations and DisplayReport, indexed from 0.
''' </summary>
<Serializable()> _
Public Class Annotations
    Private ReadOnly m_lstItems As New List(Of Annotation)

    Public ReadOnly Property Count As Integer
        Get
            Return m_lstItems.Count
        End Get
    End Property

    Public Function Item(ByVal index As Integer) As Annotation
        Return m_lstItems(index)
    End Function

    Public Sub Add(ByVal objAnnotation As Annotation)
        m_lstItems.Add(objAnnotation)
    End Sub
End Class

Partial Public Class Annotation
    ''' <summary>
    ''' Reads an &lt;annotation&gt; element of a command or report file (section, code, number,
    ''' revision, nbsTitle, hiddenNumber, originalDisplayTitle, modelDisplayTitle,
    ''' hasBeenReassigned), the form clsXMLResult writes.
    ''' </summary>
    Public Shared Function FromXml(ByVal xmlAnnotation As Xml.XmlElement) As Annotation
        Dim objAnn As New Annotation
        With objAnn
            .Group = ChildText(xmlAnnotation, "section")
            .SectionKey = ChildText(xmlAnnotation, "code")
            .Number = ChildText(xmlAnnotation, "number")
            .Revision = ChildText(xmlAnnotation, "revision")
            .NBSTitle = ChildText(xmlAnnotation, "nbsTitle")
            .HiddenNumber = ChildText(xmlAnnotation, "hiddenNumber")
            .DisplayTitle = ChildText(xmlAnnotation, "originalDisplayTitle")
            .ModelDisplayTitle = ChildText(xmlAnnotation, "modelDisplayTitle")
            Dim strReassigned As String = ChildText(xmlAnnotation, "hasBeenReassigned")
            .HasBeenReassigned = strReassigned <> "" AndAlso CInt(strReassigned) <> 0
        End With
        Return objAnn
    End Function

    Private Shared Function ChildText(ByVal xmlElem As Xml.XmlElement, ByVal strName As String) As String
        Dim xmlChild As Xml.XmlNode = xmlElem.SelectSingleNode(strName)
        If xmlChild Is Nothing Then Return ""
        Return xmlChild.InnerText
    End Function
End Class
