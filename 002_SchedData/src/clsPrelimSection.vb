Option Explicit On
Option Strict On

Imports System
Imports System.Xml
''' <summary>
''' Wraps one SectionHeading copy as
''' &lt;PrelimSection&gt;&lt;StyleSheet/&gt;heading&lt;/PrelimSection&gt;. Key, title and checked
''' state are read once, so later XML edits do not change them.
''' </summary>
Public Class clsPrelimSection
    Implements IComparable

    Private m_strSectionKey As String
    Private m_strSectionTitle As String
    Private m_xmlDoc As XmlDocument
    Private m_boolChecked As Boolean = False

    Public Sub New(ByVal xmlDom As XmlElement)
        m_strSectionKey = xmlDom.GetAttribute("key")
        m_strSectionTitle = xmlDom.GetAttribute("title")
        Dim eleSectionList As XmlElement
        Dim strChecked As String = xmlDom.GetAttribute("chk")
        ' Only exactly "1" counts as checked. A missing attribute reads as "".
        If strChecked = "1" Then
            m_boolChecked = True
        End If

        m_xmlDoc = New XmlDocument()
        m_xmlDoc.LoadXml("<PrelimSection><StyleSheet/></PrelimSection>")

        ' ImportNode makes a deep copy, so edits here do not reach the source document.
        eleSectionList = CType(m_xmlDoc.ImportNode(xmlDom, True), XmlElement)

        ' The StyleSheet placeholder stays first, and SetStyleSheetElement replaces it.
        CType(m_xmlDoc.SelectSingleNode("PrelimSection"), XmlElement).AppendChild(eleSectionList)
        eleSectionList = Nothing
    End Sub

    Public ReadOnly Property SectionKey() As String
        Get
            Return m_strSectionKey
        End Get
    End Property

    Public ReadOnly Property SectionTitle() As String
        Get
            Return m_strSectionTitle
        End Get
    End Property

    Public ReadOnly Property SectionChecked() As Boolean
        Get
            Return m_boolChecked
        End Get
    End Property

    Public ReadOnly Property SectionXML() As XmlDocument
        Get
            Return m_xmlDoc
        End Get
    End Property

    Public ReadOnly Property ListOfClauseTitlesToPrint() As List(Of String)
        Get
            Dim clauseNodes As XmlNodeList
            clauseNodes = m_xmlDoc.SelectNodes("//Clause")

            Dim listClauses As New List(Of String)

            Dim curClause As XmlElement

            For Each curClause In clauseNodes
                ' Need to add check so that only maked clause get selected except the heading
                If curClause.GetAttribute("chk") = "1" OrElse curClause.GetAttribute("heading") = "1" Then
                    If curClause.GetAttribute("disabled") <> "1" Then
                        listClauses.Add(curClause.GetAttribute("title"))
                    End If
                End If
            Next
            Return listClauses
        End Get
    End Property

    ''' <summary>
    ''' A heading's id is included only if a later sibling before the next heading is checked with
    ''' disabled other than "1". Example: heading H then clause A (chk=1, disabled=0) gives H and A; if
    ''' H is followed only by unchecked clauses, it gives neither.
    ''' </summary>
    Public ReadOnly Property ListOfClauseIDsToPrint() As List(Of String)
        Get
            Dim clauseNodes As XmlNodeList
            clauseNodes = m_xmlDoc.SelectNodes("//Clause")

            Dim listClauses As New List(Of String)

            Dim curClause As XmlElement
            For Each curClause In clauseNodes
                If curClause.GetAttribute("heading") = "1" Then
                    If curClause.GetAttribute("disabled") <> "1" Then
                        Try
                            ' Non-element siblings, such as whitespace or comments, are skipped.
                            Dim eleChild As XmlElement = NextElementSibling(curClause)
                            Dim boolheading As Boolean = True

                            While eleChild IsNot Nothing
                                If eleChild.GetAttribute("chk") = "1" AndAlso eleChild.GetAttribute("disabled") <> "1" Then
                                    boolheading = False
                                    Exit While
                                Else
                                    'chenge from default choose to heading.
                                    If eleChild.GetAttribute("heading") = "1" Then
                                        Exit While
                                    End If
                                End If
                                eleChild = NextElementSibling(eleChild)
                            End While

                            If boolheading = False Then
                                listClauses.Add(curClause.GetAttribute("id"))
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    ' Need to add check so that only maked clause get selected
                    If curClause.GetAttribute("chk") = "1" AndAlso curClause.GetAttribute("disabled") <> "1" Then
                        listClauses.Add(curClause.GetAttribute("id"))
                    End If
                End If

            Next
            Return listClauses
        End Get
    End Property

    Public Sub SetStyleSheetElement(ByVal xmlStyles As XmlElement)
        Dim xePrelimSection As XmlElement
        Dim xeOldStyleSheet As XmlElement
        Dim xeNewStyleSheet As XmlElement

        xePrelimSection = CType(m_xmlDoc.SelectSingleNode("/PrelimSection"), XmlElement)
        xeOldStyleSheet = CType(m_xmlDoc.SelectSingleNode("/PrelimSection/StyleSheet"), XmlElement)
        xeNewStyleSheet = CType(m_xmlDoc.ImportNode(xmlStyles, True), XmlElement)

        If xePrelimSection IsNot Nothing Then
            xePrelimSection.ReplaceChild(xeNewStyleSheet, xeOldStyleSheet)
        End If
    End Sub

    ''' <summary>
    ''' Prefers a checked, enabled clause with this title, otherwise a heading with it. disabled
    ''' must not be "1". If neither matches, OuterXml is read on Nothing and throws. The result
    ''' is &lt;Fragment&gt; holding the StyleSheet followed by the clause.
    ''' </summary>
    Public Function GetNamedClause(ByVal strClauseTitle As String) As XmlDocument
        Dim clauseXML As New XmlDocument
        Dim strStylesheet As String
        Dim strClausePath As String = "//Clause[@title=%1][@chk='1'][not(@disabled='1')]"
        strClausePath = strClausePath.Replace("%1", XPathLiteral(strClauseTitle))
        strStylesheet = m_xmlDoc.SelectSingleNode("//StyleSheet").OuterXml

        'if the Selection is 0 then check if the clause is a heading
        If m_xmlDoc.SelectSingleNode(strClausePath) Is Nothing Then
            strClausePath = "//Clause[@title=%1][@heading='1'][not(@disabled='1')]"
            strClausePath = strClausePath.Replace("%1", XPathLiteral(strClauseTitle))
            strStylesheet = m_xmlDoc.SelectSingleNode("//StyleSheet").OuterXml
        End If

        clauseXML.LoadXml("<Fragment>" & strStylesheet & m_xmlDoc.SelectSingleNode(strClausePath).OuterXml & "</Fragment>")

        Return clauseXML
    End Function


    ''' <summary>
    ''' Same lookup as GetNamedClause, but by id.
    ''' </summary>
    Public Function GetNamedClauseFromID(ByVal strClauseID As String) As XmlDocument
        Dim clauseXML As New XmlDocument
        Dim strStylesheet As String
        Dim strClausePath As String = "//Clause[@id='%1'][@chk='1'][not(@disabled='1')]"
        strClausePath = strClausePath.Replace("%1", strClauseID)
        strStylesheet = m_xmlDoc.SelectSingleNode("//StyleSheet").OuterXml

        If m_xmlDoc.SelectSingleNode(strClausePath) Is Nothing Then
            strClausePath = "//Clause[@id='%1'][@heading='1'][not(@disabled='1')]"
            strClausePath = strClausePath.Replace("%1", strClauseID)
        End If

        clauseXML.LoadXml("<Fragment>" & strStylesheet & m_xmlDoc.SelectSingleNode(strClausePath).OuterXml & "</Fragment>")

        Return clauseXML
    End Function

    ''' <summary>
    ''' Orders by section key with String.CompareTo. Any other object type throws ArgumentException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf (obj) Is clsPrelimSection Then
            Dim ps As clsPrelimSection = CType(obj, clsPrelimSection)
            Return m_strSectionKey.CompareTo(ps.SectionKey)
        Else
            Throw New ArgumentException("object is not a clsPrelimSection construct")
        End If

    End Function

    Private Shared Function NextElementSibling(ByVal node As XmlNode) As XmlElement
        Dim sib As XmlNode = node.NextSibling
        While sib IsNot Nothing AndAlso Not TypeOf sib Is XmlElement
            sib = sib.NextSibling
        End While
        Return CType(sib, XmlElement)
    End Function

    ''' <summary>
    ''' The value as an XPath string literal, in the quotes it does not contain; a value holding
    ''' both kinds is built with concat(). Also used by clsRefSpecSectionLite.
    ''' </summary>
    Friend Shared Function XPathLiteral(ByVal strValue As String) As String
        If Not strValue.Contains("'") Then
            Return "'" & strValue & "'"
        End If
        If Not strValue.Contains("""") Then
            Return """" & strValue & """"
        End If
        Return "concat('" & strValue.Replace("'", "', ""'"", '") & "')"
    End Function

End Class
