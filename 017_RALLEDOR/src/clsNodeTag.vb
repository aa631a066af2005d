Option Strict On
Option Explicit On

Imports System.Xml
Imports System.Runtime.InteropServices
''' <remarks>
''' Defines Optional attributes for a XmlNode object allowing the programmer to associate
''' values/objects with the node.
''' </remarks>
<ComVisible(False)> _
Public Class clsNodeTag

    ''' <summary>Identifies the NBS node type</summary>
    <ComVisible(False)> _
    Public Enum NodeTypes
        SpecGroup
        SpecWorksection
        SpecSchedGroup
        SpecSched
        SpecTitlePage
        SpecClauseDummy
        SpecClause
        SchedHeading
        SchedSubHeading
        SchedConstruction
        SchedPrelimContract
        QUAVOVEXLink
    End Enum

    ''' <summary>Indices of the tree view images (ilTreeview) that the summary view picks by status</summary>
    <ComVisible(False)> _
    Public Enum NodeImageIndices
        expand_pink0 = 35
        expand_pink125
        expand_pink250
        expand_pink375
        expand_pink500
        expand_pink625
        expand_pink750
        expand_pink875
        expand_pink100
        pink0 = 47
        pink125
        pink250
        pink375
        pink500
        pink625
        pink750
        pink875
        pink100
        spectype_clauseNC = 57
        spectype_clauseNCP
        spectype_clauseNCP_NC
    End Enum

    Private m_objNodeType As NodeTypes
    ''' <summary>
    ''' Maps attribute names to string values. Callers get this same table through XmlAttributes and
    ''' can change it.
    ''' </summary>
    Private m_objHashTable As Hashtable
    ''' <summary>
    ''' Only the parent is linked; no list of children is kept, so navigation goes upward only.
    ''' </summary>
    Private m_objParentNodeTag As clsNodeTag
    Private m_objAdditionalInfo As Object

    ''' <summary>Constructor method defining the node type, the parent node tag</summary>
    ''' <param name="objNodeType">NodeTypes enum</param>
    ''' <param name="objParentNodeTag">The parent node tag</param>
    ''' <remarks>Creates a new hashtable to hold the attributes</remarks>
    Public Sub New(ByVal objNodeType As NodeTypes, ByVal objParentNodeTag As clsNodeTag)

        ' Every constructor chains to the four-argument one, so the hashtable always exists.
        Me.New(objNodeType, objParentNodeTag, Nothing, Nothing)

    End Sub

    ''' <summary>Constructor method defining the node type, the parent node tag and the XmlElement to parse</summary>
    ''' <param name="objNodeType">NodeTypes enum</param>
    ''' <param name="objParentNodeTag">The parent node tag</param>
    ''' <param name="objXmlElement">The XmlElement to be parsed and stored as attributes to the node</param>
    ''' <remarks>Creates a new hashtable to hold the attributes.</remarks>
    Public Sub New(ByVal objNodeType As NodeTypes, ByVal objParentNodeTag As clsNodeTag, ByVal objXmlElement As XmlElement)

        Me.New(objNodeType, objParentNodeTag, objXmlElement, Nothing)

    End Sub

    ''' <summary>Constructor method defining the node type, the parent node tag, the XmlElement to be parsed and some additional information </summary>
    ''' <param name="objNodeType">NodeTypes enum</param>
    ''' <param name="objParentNodeTag">The parent node tag</param>
    ''' <param name="objXmlElement">The XmlElement to be parsed and stored as attributes to the node</param>
    ''' <param name="objAdditionalInfo">Additional info reference to an object</param>
    ''' <remarks>Create a new hashtable to hold the attributes</remarks>
    Public Sub New(ByVal objNodeType As NodeTypes, Optional ByVal objParentNodeTag As clsNodeTag = Nothing, Optional ByVal objXmlElement As XmlElement = Nothing, Optional ByVal objAdditionalInfo As Object = Nothing)

        m_objNodeType = objNodeType
        m_objHashTable = New Hashtable
        m_objParentNodeTag = objParentNodeTag
        m_objAdditionalInfo = objAdditionalInfo

        ' Runs after the hashtable is created; without an element the table stays empty.
        ParseAttributes(objXmlElement)

    End Sub

    ''' <summary>Parses the given Xml element and stores the attribute to the hashtable</summary>
    Private Sub ParseAttributes(ByVal objXmlElement As XmlElement)

        If objXmlElement Is Nothing Then Exit Sub

        Dim objXmlAttribute As XmlAttribute
        ' Names are qualified, including any prefix such as xml:lang, and keys are case-sensitive,
        ' so ID and id are separate entries. Attribute names in one element are unique, so Add
        ' meets no duplicates.
        For Each objXmlAttribute In objXmlElement.Attributes
            m_objHashTable.Add(objXmlAttribute.Name, objXmlAttribute.Value)
        Next

    End Sub

    ''' <summary>Read only property that Gets one of NodeTypes enum</summary>
    ''' <value>NodeTypes enum</value>
    Public ReadOnly Property NodeType() As NodeTypes
        Get
            Return m_objNodeType
        End Get
    End Property

    ''' <summary>Gets the hashtable that contains all the attributes of the node</summary>
    ''' <value>Hashtable containing the attributes</value>
    Public ReadOnly Property XmlAttributes() As Hashtable
        Get
            Return m_objHashTable
        End Get
    End Property

    ''' <summary>Gets the parent node tag object</summary>
    ''' <value>The parent clsNodeTag object</value>
    Public ReadOnly Property ParentNodeTag() As clsNodeTag
        Get
            Return m_objParentNodeTag
        End Get
    End Property

    ''' <summary>Gets the additional info object. Currently using only with NBSLink nodes and storing the XmlDocument linked to the node</summary>
    Public ReadOnly Property AdditionalInfo() As Object
        Get
            Return m_objAdditionalInfo
        End Get
    End Property

End Class
