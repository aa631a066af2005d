' Reports whether an entity's XML holds a keyword, checking every descendant PrV element for an id
' matching the keyword's id.
Imports System.Xml.Linq

Module RevisionExtensions
    Public Function KeywordIsInEntityXML(ByVal xKeywordXMLToFind As XElement, ByVal xEntityXMLToSearch As XElement) As Boolean
        Dim length As Boolean = False

        'assumes xKeywordXMLToFind and xEntityXMLToSearch have already been properly checked for validity

        Dim keywordToFind As XElement = xKeywordXMLToFind

        ' The triple-dot axis searches all descendants. A missing id reads as Nothing, which VB
        ' string comparison treats as equal to an empty id.
        Dim containingParas = From x In xEntityXMLToSearch...<PrV> _
                             Where x.@id = keywordToFind.@id

        Dim paras = containingParas.ToList()

        length = (paras.Count > 0)
        Return length
    End Function
End Module
