Imports System.Xml

''' <summary>
''' A class representing the reference specification. This is a lighter class than the refspec stored in 
''' iQUAVOVEXDocument classes - instead of containing all the data it just has enough to build the context menu.
'''
''' </summary>
''' <remarks></remarks>
Public Class clsRefSpec
    ''' <summary>
    ''' Both maps are keyed by the section's Number attribute. When a key repeats, the first section
    ''' read is kept and later ones are dropped.
    ''' </summary>
    Private m_objAutoSections As Dictionary(Of String, clsRefSpecSectionLite)
    Private m_objExtraSections As Dictionary(Of String, clsRefSpecSectionLite)

    Public Sub New()
        m_objAutoSections = New Dictionary(Of String, clsRefSpecSectionLite)
        m_objExtraSections = New Dictionary(Of String, clsRefSpecSectionLite)
    End Sub

    ''' <summary>
    ''' Constructor - takes a root element from a section fragment
    ''' </summary>
    ''' <param name="xmlRoot"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal xmlRoot As XmlElement)
        Me.New()
        Dim refSpecSect As clsRefSpecSectionLite
        Dim xmlNode As XmlElement
        ' A path that starts with "//" searches the whole document that owns xmlRoot, not just the
        ' nodes under it.
        For Each xmlNode In xmlRoot.SelectNodes("//AutoSections//Section")
            refSpecSect = New clsRefSpecSectionLite(xmlNode)
            If Not m_objAutoSections.ContainsKey(refSpecSect.SectionKey) Then
                m_objAutoSections.Add(refSpecSect.SectionKey, refSpecSect)
            End If
        Next
        For Each xmlNode In xmlRoot.SelectNodes("//ExtraSections//Section")
            refSpecSect = New clsRefSpecSectionLite(xmlNode)
            If Not m_objExtraSections.ContainsKey(refSpecSect.SectionKey) Then
                m_objExtraSections.Add(refSpecSect.SectionKey, refSpecSect)
            End If
        Next
    End Sub

    Public ReadOnly Property AutoSections() As Dictionary(Of String, clsRefSpecSectionLite)
        Get
            Return Me.m_objAutoSections
        End Get
    End Property

    Public ReadOnly Property ExtraSections() As Dictionary(Of String, clsRefSpecSectionLite)
        Get
            Return Me.m_objExtraSections
        End Get
    End Property

    ''' <summary>
    ''' A new list is built on every call. If a key is in both maps, its section appears twice.
    ''' </summary>
    Public ReadOnly Property AllSections() As List(Of clsRefSpecSectionLite)
        Get
            Dim lstReturn As New List(Of clsRefSpecSectionLite)
            lstReturn.AddRange(AutoSections.Values)
            lstReturn.AddRange(ExtraSections.Values)
            lstReturn.Sort()
            Return lstReturn
        End Get
    End Property

    ''' <summary>
    ''' Auto sections are checked before extra sections, and IDs found in neither are skipped. The
    ''' result is sorted by key, not kept in idList order, and a repeated ID gives a repeated entry.
    ''' </summary>
    Public Function GetSelectedSections(ByVal idList As List(Of String)) As List(Of clsRefSpecSectionLite)
        Dim lstReturn As New List(Of clsRefSpecSectionLite)
        Dim refSpec As clsRefSpecSectionLite = Nothing
        For Each id As String In idList
            If m_objAutoSections.TryGetValue(id, refSpec) Then
                lstReturn.Add(refSpec)
            ElseIf m_objExtraSections.TryGetValue(id, refSpec) Then
                lstReturn.Add(refSpec)
            End If
            refSpec = Nothing
        Next
        lstReturn.Sort()
        Return lstReturn
    End Function

    ''' <summary>
    ''' Returns a document version structure suitable for outputting to the text formatter
    ''' If idlist is set (which should be an array containing Section IDs to get) then it gets selected sections,
    ''' otherwise gets all sections
    ''' </summary>
    ''' <param name="idList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSectionsForTextExport(Optional ByVal idList As List(Of String) = Nothing) As XmlDocument
        Dim xmlReturn As New XmlDocument
        xmlReturn.LoadXml("<TextExport/>")

        Dim xmlTextRoot As XmlElement = xmlReturn.DocumentElement

        Dim lstRefSpecSects As List(Of clsRefSpecSectionLite)
        ' Nothing means every section, but an empty list gives an empty TextExport.
        If idList IsNot Nothing Then
            lstRefSpecSects = GetSelectedSections(idList)
        Else
            lstRefSpecSects = AllSections
        End If

        Dim xmlNewChild As XmlElement
        ' Sections are appended in sorted key order.
        For Each sect As clsRefSpecSectionLite In lstRefSpecSects
            ' N.B. we don't want to import the whole section doc, just the section itself
            xmlNewChild = xmlReturn.ImportNode(sect.SectionXML.SelectSingleNode("//Section"), True)

            xmlTextRoot.AppendChild(xmlNewChild)
        Next

        Return xmlReturn
    End Function
End Class
