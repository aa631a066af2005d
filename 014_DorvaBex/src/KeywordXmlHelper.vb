''' <summary>
''' Builds and edits keyword text held as small XML fragments whose root is a Txt element.
''' CreateXmlForKeyword joins a list of strings into an English-style list inside Txt. The two
''' Remove functions parse such a fragment and find a direct child Doc or Spa element whose type
''' attribute equals a given Guid. They replace that element with a plain Txt element holding its
''' text and return the re-serialised fragment.
''' </summary>
Public Class KeywordXmlHelper

#Region "Shared Functions"

    ''' <summary>
    ''' Examples: ["a"] gives "&lt;Txt&gt;a.&lt;/Txt&gt;", ["a","b"] gives "&lt;Txt&gt;a and
    ''' b.&lt;/Txt&gt;", and an empty list gives "&lt;Txt&gt;&lt;/Txt&gt;". The strings are inserted
    ''' as raw markup without escaping.
    ''' </summary>
    Public Shared Function CreateXmlForKeyword(ByVal objInnerXML As List(Of String)) As String
        'used to build the structure of Keyword's <innerXml> element
        Dim xmlIndicesString = ""

        Dim objCount = objInnerXML.Count

        If objCount = 1 Then
            xmlIndicesString = xmlIndicesString & objInnerXML(0)
            If (Not xmlIndicesString.EndsWith(".")) Then xmlIndicesString = xmlIndicesString & "."
        ElseIf objCount = 2 Then
            xmlIndicesString = xmlIndicesString & objInnerXML(0) & " and " & objInnerXML(1)
            If (Not xmlIndicesString.EndsWith(".")) Then xmlIndicesString = xmlIndicesString & "."
        ElseIf objCount > 2 Then
            ' For ["a","b","c"] the loop yields "a;<Brk />" then "b;<Brk />and " then "c.", so the
            ' result is "a;<Brk />b;<Brk />and c.". Only the last item gets a full stop added.
            For i = 0 To objInnerXML.Count - 1
                Dim objinnerXmlString = objInnerXML(i)
                If (i = objInnerXML.Count - 1) Then
                    If (Not objinnerXmlString.EndsWith(".")) Then objinnerXmlString &= "."
                ElseIf (i = objInnerXML.Count - 2) Then
                    objinnerXmlString &= ";<Brk />and "
                Else
                    objinnerXmlString &= ";<Brk />"
                End If
                xmlIndicesString &= objinnerXmlString

            Next i
        End If

        xmlIndicesString = "<Txt>" & xmlIndicesString & "</Txt>"

        'return built XML string
        Return xmlIndicesString
    End Function

    Public Shared Function RemoveDocumentFromKeywordValue(ByVal keywordValue As String, ByVal documentId As Guid) As String
        ' Input that is not Nothing must be well-formed XML, otherwise XDocument.Parse throws.
        If keywordValue Is Nothing Then Return Nothing

        Dim xKeyword = KeywordXmlToXDocument(keywordValue)
        Dim listOfElements As List(Of Xml.Linq.XElement) = KeywordXmlToElementList(xKeyword)

        RemoveDocumentWithId(listOfElements, documentId)

        ' The edit was made on elements inside xKeyword, so serialising the document returns the
        ' changed fragment using LINQ to XML's default formatting.
        Return xKeyword.ToString()
    End Function

    ''' <summary>
    ''' Works the same way as RemoveDocumentFromKeywordValue but targets Spa elements. There is no
    ''' As clause, so the string comes back typed as Object.
    ''' </summary>
    Public Shared Function RemoveSpaceFromKeywordValue(ByVal keywordValue As String, ByVal spaceId As Guid)
        If keywordValue Is Nothing Then Return Nothing

        Dim xKeyword = KeywordXmlToXDocument(keywordValue)
        Dim listOfElements As List(Of XElement) = KeywordXmlToElementList(xKeyword)

        RemoveSpaceWithId(listOfElements, spaceId)

        Return xKeyword.ToString()
    End Function

#End Region
#Region "Private Functions"
    ''' <summary>
    ''' Returns the text from the first "As" up to the first "&lt;Doc". For example, "x As y
    ''' &lt;Doc" gives "As y ". It returns an empty string if either marker is missing or "&lt;Doc"
    ''' comes first.
    ''' </summary>
    Private Shared Function GetDocumentPrefix(ByVal keywordXMLString As String)
        Dim documentStartIndex = keywordXMLString.IndexOf("As")
        Dim firstDocumentElementIndex = keywordXMLString.IndexOf("<Doc")

        If documentStartIndex >= 0 AndAlso firstDocumentElementIndex > documentStartIndex Then
            Return keywordXMLString.Substring(documentStartIndex, firstDocumentElementIndex - documentStartIndex)
        Else
            Return ""
        End If
    End Function

    Private Shared Function KeywordXmlToXDocument(ByVal xmlString As String) As Xml.Linq.XDocument
        Return Xml.Linq.XDocument.Parse(xmlString)
    End Function

    Private Shared Function KeywordXmlToElementList(ByVal xml As Xml.Linq.XDocument) As List(Of XElement)
        ' The root must be named Txt, otherwise no elements are returned. Only its direct children
        ' are searched, not nested elements.
        Return xml.Elements("Txt").Elements().ToList()
    End Function

    ''' <summary>
    ''' The type attribute is compared with Guid.ToString(), which gives the lowercase hyphenated
    ''' form, so the attribute must use exactly that form. SingleOrDefault throws if more than one
    ''' element matches.
    ''' </summary>
    Private Shared Sub RemoveDocumentWithId(ByRef elementList As List(Of XElement), ByVal documentId As Guid)
        'replaces the <Doc type="docID"> element with the given document id by a <Txt> element holding its text
        Dim docElement As XElement = (From node In elementList
                                       Where node.Name = "Doc" AndAlso
                                           node.Attribute("type").Value = documentId.ToString()
                                       Select node).SingleOrDefault()

        If docElement IsNot Nothing Then
            ' ReplaceWith edits the owning document in place, and Value keeps all descendant text
            ' of the removed element.
            docElement.ReplaceWith(New XElement("Txt", docElement.Value))
        End If
    End Sub
    Private Shared Sub RemoveSpaceWithId(ByRef elementList As List(Of XElement), ByVal spaceId As Guid)
        Dim spaceElement As XElement = (From node In elementList
                                               Where node.Name = "Spa" AndAlso
                                                   node.Attribute("type").Value = spaceId.ToString()
                                               Select node).SingleOrDefault()

        If spaceElement IsNot Nothing Then
            spaceElement.ReplaceWith(New XElement("Txt", spaceElement.Value))
        End If
    End Sub
#End Region
End Class
