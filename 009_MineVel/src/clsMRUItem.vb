' clsMRUItem holds one file path and a last-edited date for a recently used file, and exposes the
' file name, full path, date text and a picture file name. The picture name is chosen from the
' document type that GetDocType and GetSpecType return for the path. clsNodeTag wraps an XML
' element, copies its attributes into a hashtable and maps its NodeType attribute onto an enum.
' From these it builds an Annotation, and the node type decides how the hidden number is composed.
' ReportingString gives either the element's raw XML or a numbered key=value listing of its
' attributes.
Imports System.IO


''' <summary>
''' A simple object that is a single mru item
''' </summary>
''' <remarks></remarks>
Friend Class clsMRUItem
    Private m_strFileName As String
    Private m_dateLastEdited As Date

    ''' <summary>
    ''' A missing file throws ArgumentException before any field is set. If strDate is empty, which
    ''' is the default, or cannot be parsed, the date falls back to the file's last write time on
    ''' disk.
    ''' </summary>
    Friend Sub New(ByVal strFileName As String, Optional ByVal strDate As String = "")
        If My.Computer.FileSystem.FileExists(strFileName) = False Then
            Throw New System.ArgumentException("clsMRUItem Exception, could not find file on disk")
        End If
        m_strFileName = strFileName
        If DateTime.TryParse(strDate, m_dateLastEdited) = False Then
            m_dateLastEdited = File.GetLastWriteTime(strFileName)
            FormatDateTime(m_dateLastEdited, DateFormat.LongDate)
        End If

    End Sub

    ''' <summary>
    ''' Only the last path segment is returned, so a stored path of C:\Jobs\a.spx gives a.spx.
    ''' </summary>
    Public ReadOnly Property ShortName() As String
        Get
            Return My.Computer.FileSystem.GetName(m_strFileName)
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return m_strFileName
        End Get
    End Property

    ''' <summary>
    ''' The date is turned into text with the current culture's default format. It holds either the
    ''' parsed strDate or the file's write time.
    ''' </summary>
    Public ReadOnly Property DateLastUsed() As String
        Get
            Return m_dateLastEdited.ToString
        End Get
    End Property

    ''' <summary>
    ''' Only a file name is returned; the caller supplies the folder. Specifier files are split
    ''' further by spec type. Any unmatched document or spec type falls back to building.gif.
    ''' </summary>
    Public ReadOnly Property Image() As String
        Get
            Select Case GetDocType(m_strFileName)
                Case FileTypes.Scheduler
                    Return "scheduler.gif"
                Case FileTypes.CostTracking
                    Return "costtracking.gif"
                Case FileTypes.Specifier
                    Select Case GetSpecType(m_strFileName)
                        Case SpecFileTypes.Building
                            Return "building.gif"
                        Case SpecFileTypes.ES
                            Return "engineering_services.gif"
                        Case SpecFileTypes.Landscape
                            Return "landscape.gif"
                        Case Else : Return "building.gif"
                    End Select
                Case FileTypes.QUAVOVEXCreate
                    Return "spex.gif"

                Case Else
                    'default, just return something???
                    Return "building.gif"
            End Select

        End Get
    End Property
   
End Class


    <Serializable()> _
Class clsNodeTag
    Enum NodeTypes
        SpecGroup
        SpecWorksection
        SpecSchedGroup
        SpecSched
        SpecTitlePage
        SpecClauseDummy
        SpecClause
        SchedHeading
        SchedConstruction
        SchedPrelimContract
        SchedPrelimSectionHeading
        SchedPrelimClause
        CostTrackingParent
        CostTrackingChild
        CreateProjectManagement
        CreatePrelim
        CreateGroup
        CreateSubGroup
        CreateWorkSection
        CreateSystem
        CreateProduct
    End Enum

    Private m_objNodeType As NodeTypes
    ''' <summary>
    ''' Maps attribute name to attribute value, one entry per attribute of the wrapped element. Add
    ''' throws on a duplicate key, but names within one XML element are unique, so it cannot clash.
    ''' </summary>
    Private m_objHashTable As Hashtable = New Hashtable
    Private m_objXMLElem As Xml.XmlElement

    ''' <summary>
    ''' The element is kept for Annotation and ReportingString, and its attributes are parsed before
    ''' NodeType is read from the table. The attribute texts SchedSectionHeading and SchedClause map
    ''' to the SchedPrelim members, so those two texts differ from the enum names. A missing or
    ''' unknown NodeType leaves the field at its default, SpecGroup, the first enum member.
    ''' </summary>
    Public Sub New(ByVal objXmlElem As Xml.XmlElement)
        m_objXMLElem = objXmlElem
        ParseAttributes(objXmlElem)
        Select Case m_objHashTable("NodeType")
            Case "SpecGroup" : m_objNodeType = NodeTypes.SpecGroup
            Case "SpecWorksection" : m_objNodeType = NodeTypes.SpecWorksection
            Case "SpecSchedGroup" : m_objNodeType = NodeTypes.SpecSchedGroup
            Case "SpecSched" : m_objNodeType = NodeTypes.SpecSched
            Case "SpecTitlePage" : m_objNodeType = NodeTypes.SpecTitlePage
            Case "SpecClauseDummy" : m_objNodeType = NodeTypes.SpecClauseDummy
            Case "SpecClause" : m_objNodeType = NodeTypes.SpecClause
            Case "SchedHeading" : m_objNodeType = NodeTypes.SchedHeading
            Case "SchedConstruction" : m_objNodeType = NodeTypes.SchedConstruction
            Case "SchedPrelimContract" : m_objNodeType = NodeTypes.SchedPrelimContract
            Case "SchedSectionHeading" : m_objNodeType = NodeTypes.SchedPrelimSectionHeading
            Case "SchedClause" : m_objNodeType = NodeTypes.SchedPrelimClause
            Case "CostTrackingChild" : m_objNodeType = NodeTypes.CostTrackingChild
            Case "CostTrackingParent" : m_objNodeType = NodeTypes.CostTrackingParent
            Case "CreateProjectManagement" : m_objNodeType = NodeTypes.CreateProjectManagement
            Case "CreatePrelim" : m_objNodeType = NodeTypes.CreatePrelim
            Case "CreateGroup" : m_objNodeType = NodeTypes.CreateGroup
            Case "CreateSubGroup" : m_objNodeType = NodeTypes.CreateSubGroup
            Case "CreateWorkSection" : m_objNodeType = NodeTypes.CreateWorkSection
            Case "CreateSystem" : m_objNodeType = NodeTypes.CreateSystem
            Case "CreateProduct" : m_objNodeType = NodeTypes.CreateProduct
        End Select
    End Sub

    ''' <summary>
    ''' A Nothing element leaves the hashtable empty instead of throwing.
    ''' </summary>
    Private Sub ParseAttributes(ByVal objXmlElement As Xml.XmlElement)

        If Not objXmlElement Is Nothing Then
            For Each oXmlAttribute As Xml.XmlAttribute In objXmlElement.Attributes
                m_objHashTable.Add(oXmlAttribute.Name, oXmlAttribute.Value)
            Next
        End If
    End Sub

    ''' <summary>
    ''' CreateSystem and CreateProduct elements read GroupCode, WorkSectionCode and ClauseNumber,
    ''' while all other elements read groupCode, wsCode and Code. Any exception is caught, and its
    ''' message is returned in DisplayTitle of a partly filled annotation, so callers never see the
    ''' throw.
    ''' </summary>
    Public ReadOnly Property Annotation() As Annotation
        Get

            'UPDATED TO WORK WITH SCHEDCLAUSES FROM BUILDER 5/12/09
            Dim objAnnotation As New Annotation
            Dim QUAVOVEXText As String = ""
            Try

                With objAnnotation
                    If m_objXMLElem.GetAttribute("NodeType") = "CreateSystem" Or m_objXMLElem.GetAttribute("NodeType") = "CreateProduct" Then
                        If Not m_objXMLElem.Attributes.GetNamedItem("GroupCode") Is Nothing Then
                            .Group = m_objXMLElem.GetAttribute("GroupCode")
                        End If
                        ' GetAttribute returns an empty string when the attribute is absent, so
                        ' sectionKey is never Nothing here.
                        Dim sectionKey As String = m_objXMLElem.GetAttribute("WorkSectionCode")
                        ' Keeps only the text after the first underscore, so AB_123 becomes 123.
                        ' With no underscore, IndexOf gives -1, the start becomes 0 and the whole
                        ' code is kept.
                        sectionKey = sectionKey.Substring(sectionKey.IndexOf("_") + 1)
                        If Not sectionKey Is Nothing Then
                            .SectionKey = sectionKey
                        End If
                        If Not m_objXMLElem.Attributes.GetNamedItem("ClauseNumber") Is Nothing Then
                            .Number = m_objXMLElem.GetAttribute("ClauseNumber")
                        End If
                        If Not m_objXMLElem.Attributes.GetNamedItem("Title") Is Nothing Then
                            .QUAVOVEXTitle = m_objXMLElem.GetAttribute("Title")
                        End If
                        If Not m_objXMLElem.Attributes.GetNamedItem("CopyText") Is Nothing Then
                            QUAVOVEXText = m_objXMLElem.GetAttribute("CopyText")
                        End If
                    Else
                        If Not m_objXMLElem.Attributes.GetNamedItem("groupCode") Is Nothing Then
                            .Group = m_objXMLElem.GetAttribute("groupCode")
                        End If
                        If Not m_objXMLElem.Attributes.GetNamedItem("wsCode") Is Nothing Then
                            .SectionKey = m_objXMLElem.GetAttribute("wsCode")
                        End If
                        If Not m_objXMLElem.Attributes.GetNamedItem("Code") Is Nothing Then
                            .Number = m_objXMLElem.GetAttribute("Code")
                        End If
                        If Not m_objXMLElem.Attributes.GetNamedItem("Title") Is Nothing Then
                            .QUAVOVEXTitle = m_objXMLElem.GetAttribute("Title")
                        End If
                        If Not m_objXMLElem.Attributes.GetNamedItem("CopyText") Is Nothing Then
                            QUAVOVEXText = m_objXMLElem.GetAttribute("CopyText")
                        End If
                    End If

                    ' When the element has no CopyText, an empty string is formatted.
                    .DisplayTitle = modAnnot.FormatDisplayString(QUAVOVEXText)

                    ' SpecClause joins group, section key and number, so G, 12 and 3 give G_12_3.
                    ' SpecWorksection gives G_3. The listed schedule and cost tracking types use
                    ' Number alone. Other types, including every Create type, leave HiddenNumber
                    ' unset.
                    Select Case m_objNodeType
                        Case clsNodeTag.NodeTypes.SpecClause
                            .HiddenNumber = .Group & "_" & .SectionKey & "_" & .Number
                        Case clsNodeTag.NodeTypes.SpecWorksection
                            .HiddenNumber = .Group & "_" & .Number
                        Case clsNodeTag.NodeTypes.SpecGroup
                            .HiddenNumber = .Number
                        Case clsNodeTag.NodeTypes.SchedConstruction
                            .HiddenNumber = .Number
                        Case clsNodeTag.NodeTypes.SchedHeading
                            .HiddenNumber = .Number
                        Case clsNodeTag.NodeTypes.SchedPrelimClause
                            .HiddenNumber = .Number
                        Case clsNodeTag.NodeTypes.SchedPrelimSectionHeading
                            .HiddenNumber = .Number
                        Case clsNodeTag.NodeTypes.CostTrackingParent
                            .HiddenNumber = .Number
                        Case clsNodeTag.NodeTypes.CostTrackingChild
                            .HiddenNumber = .Number
                    End Select
                End With
                Return objAnnotation
            Catch ex As Exception
                objAnnotation.DisplayTitle = ex.Message
                Return objAnnotation
            End Try
        End Get
    End Property

    Public ReadOnly Property NodeType() As NodeTypes
        Get
            Return m_objNodeType
        End Get
    End Property

    ''' <summary>
    ''' Returns the table itself rather than a copy, so a caller's changes show up in
    ''' ReportingString.
    ''' </summary>
    Public ReadOnly Property XmlAttributes() As Hashtable
        Get
            Return m_objHashTable
        End Get
    End Property

    ''' <summary>
    ''' By default it returns the element's OuterXml. Otherwise it writes a header line and then one
    ''' line per attribute as index: key=value, in the hashtable's enumeration order rather than
    ''' document order. Both the header and each entry add a newline, so a blank line follows the
    ''' header.
    ''' </summary>
    Public Function ReportingString(Optional ByVal boolXMLFormat As Boolean = True) As String
        If boolXMLFormat Then
            Return m_objXMLElem.OuterXml
        Else
            Dim strBuilder As String = _
                "||QUAVOVEX_Annotation_Item||" & vbNewLine
            Dim intKeyCounter As Integer = 0
            For Each strKey As String In m_objHashTable.Keys
                strBuilder = strBuilder & vbNewLine & _
                intKeyCounter.ToString & ": " & strKey & "=" & m_objHashTable(strKey)
                intKeyCounter += 1
            Next
            Return strBuilder
        End If
    End Function
End Class
