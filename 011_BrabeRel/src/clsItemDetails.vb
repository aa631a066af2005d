''' <summary>
''' CLASS        : BrabeRel.clsItemDetails
'''
''' Description  : This class holds basic details about a group, worksection  or clause.
'''                It is used during the 'printing' process to reduce the calls to the
'''                data layer.
'''
''' Changes      : 21/04/2003 - Added GroupKey and worksection property
'''                26/08/2005 - Added Support for IsComplete of a group
'''                03/09/2005 - Added Support for LastRevisionCode and
'''                             LastRevisionDated of a section
'''                04/10/2005 - Added GroupTitle and SectionTitle
''' </summary>
<Serializable()> _
Public Class clsItemDetails

#Region "enumerations"

    ''' <summary>
    ''' Values are set explicitly at 0, 1 and 2, so reordering the members would not change the
    ''' number a serialized instance holds.
    ''' </summary>
    Public Enum ItemTypes
        Group = 0
        Section = 1
        Clause = 2
    End Enum

#End Region

#Region "Variables"

    ''' <summary>
    ''' String fields start as empty strings, so every String property returns "" rather than
    ''' Nothing until it is assigned.
    ''' </summary>
    Private m_strGroupKey As String = ""
    Private m_strGroupTitle As String = ""
    Private m_strSectionKey As String = ""
    Private m_strSectionTitle As String = ""
    Private m_strClauseNumber As String = "" ' Clause number without revision, if any.
    ''' <summary>
    ''' Holds the revision as displayed: ClauseRevision stores a single space here when given "!",
    ''' so ClauseNumber pads the number instead of showing the marker.
    ''' </summary>
    Private m_strClauseRevision As String = ""
    Private m_strClauseRevisionChange As String = "" ' Text of change for TOC.
    Private m_strClauseHeadingOrder As String = ""
    Private m_strClauseTitle As String = ""
    Private m_bIsComplete As Boolean = False

    ''' <summary>
    ''' No initialiser, so 0.0 until set; ImageIndex maps values from 0 to 1 onto icon positions.
    ''' </summary>
    Private m_nFractionComplete As Double

    Private m_strClauseBodyXML As String = ""
    Private m_strClauseStylesheetXML As String = ""
    ''' <summary>
    ''' Filled only by the two SetClauseRTF overloads and read back through ClauseRTF.
    ''' </summary>
    Private m_strClauseBodyRTF As String = ""
    Private m_strClausePointer As String = ""

    Private m_strLastRevisionCode As String = ""
    Private m_strLastRevisionDated As String = ""

    Private m_nPageNumber As Integer = 0

    ''' <summary>
    ''' Not initialised, so a new instance reports ItemTypes.Group, the zero value, until ItemType
    ''' is set.
    ''' </summary>
    Private m_enumItemType As ItemTypes

    Private m_strSectionRevisionPurpose As String = ""
    Private m_bIsSchedule As Boolean = False
    Private m_bRequiresSave As Boolean = False
    Private m_bRequiresRevision As Boolean = False
    Private m_bSelectedForPrinting As Boolean = False
    Private m_strRevisionCode As String = ""
    Private m_strRevisionTitle As String = ""
    Private m_strRevisionDate As String = ""
    ''' <summary>
    ''' Written only by SetSectionStatus, because the SectionStatus property has no setter.
    ''' </summary>
    Private m_strSectionStatus As String = ""
    Private m_bHideNumber As Boolean = False

    Private m_bIsClauseHeading As Boolean = False
    Private m_bClauseHeadingHasBody As Boolean = False

    Private m_strUnformattedClauseRevision As String = "" ' Original z heading type revision, without revision type symbol.

#End Region

#Region "Properties"

    Public Property ItemType() As ItemTypes
        Get
            Return m_enumItemType
        End Get
        Set(ByVal Value As ItemTypes)
            m_enumItemType = Value
        End Set
    End Property

    Public Property GroupKey() As String
        Get
            Return m_strGroupKey
        End Get
        Set(ByVal Value As String)
            m_strGroupKey = Value
        End Set
    End Property

    Public Property GroupTitle() As String
        Get
            Return m_strGroupTitle
        End Get
        Set(ByVal Value As String)
            m_strGroupTitle = Value
        End Set
    End Property

    Public Property SectionKey() As String
        Get
            Return m_strSectionKey
        End Get
        Set(ByVal Value As String)
            m_strSectionKey = Value
        End Set
    End Property

    Public Property SectionTitle() As String
        Get
            Return m_strSectionTitle
        End Get
        Set(ByVal Value As String)
            m_strSectionTitle = Value
        End Set
    End Property

    Public Property LastRevisionCode() As String
        Get
            Return m_strLastRevisionCode
        End Get
        Set(ByVal Value As String)
            m_strLastRevisionCode = Value
        End Set
    End Property

    Public Property LastRevisionDated() As String
        Get
            Return m_strLastRevisionDated
        End Get
        Set(ByVal Value As String)
            m_strLastRevisionDated = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading and writing differ: the setter stores only the base number, while the getter appends
    ''' the displayed revision. With number "4.2" and ClauseRevision "b", reading gives "4.2b";
    ''' assigning that back would store "4.2b" as the base and then read "4.2bb".
    ''' </summary>
    Public Property ClauseNumber() As String
        Get
            Return m_strClauseNumber & m_strClauseRevision
        End Get
        Set(ByVal Value As String)
            m_strClauseNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Same join as ClauseNumber but with the revision exactly as passed to ClauseRevision, so "!"
    ''' survives: number "4.2" with revision "!" gives "4.2!" here and "4.2 " from ClauseNumber.
    ''' </summary>
    Public ReadOnly Property UnformattedClauseNumber() As String
        Get
            Return m_strClauseNumber & m_strUnformattedClauseRevision
        End Get
    End Property

    Public Property ClauseTitle() As String
        Get
            Return m_strClauseTitle
        End Get
        Set(ByVal Value As String)
            m_strClauseTitle = Value
        End Set
    End Property

    Public Property ClauseRevisionChange() As String
        Get
            Return m_strClauseRevisionChange
        End Get
        Set(ByVal Value As String)
            m_strClauseRevisionChange = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; the value can be read only through the two clause-number properties. Both fields
    ''' are updated on every set, so they hold the same text except when the value is "!".
    ''' </summary>
    Public WriteOnly Property ClauseRevision() As String
        Set(ByVal Value As String)
            If Value = "!" Then
                m_strClauseRevision = " "
            Else
                m_strClauseRevision = Value
            End If
            m_strUnformattedClauseRevision = Value
        End Set
    End Property

    Public Property ClausePointer() As String
        Get
            Return m_strClausePointer
        End Get
        Set(ByVal Value As String)
            m_strClausePointer = Value
        End Set
    End Property

    Public Property ClauseHideNumber() As Boolean
        Get
            Return m_bHideNumber
        End Get
        Set(ByVal Value As Boolean)
            m_bHideNumber = Value
        End Set
    End Property

    Public Property FractionComplete() As Double
        Get
            Return m_nFractionComplete
        End Get
        Set(ByVal Value As Double)
            m_nFractionComplete = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the label from keys and titles. With no section key it is group key, space, group
    ''' title ("A" and "General" give "A General"); otherwise group and section keys are joined with
    ''' no separator before the section title ("A", "10" and "Walls" give "A10 Walls").
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            Dim strClauseNumberString As String = m_strGroupKey

            If m_strSectionKey = "" Then
                Return m_strGroupKey & " " & m_strGroupTitle
            Else
                Return m_strGroupKey & m_strSectionKey & " " & m_strSectionTitle
            End If

        End Get
    End Property

    ''' <summary>
    ''' Maps FractionComplete to an icon index by scaling it to eighths and adding 8, so fractions
    ''' from 0 to 1 land between 8 and 16, and a complete group lands on 26.
    ''' </summary>
    Public ReadOnly Property ImageIndex() As Integer
        Get
            Dim nImageIndex As Integer

            ' CInt rounds to the nearest whole number with ties going to even: 0.5 gives 4, 0.5625
            ' (4.5) also gives 4, and 0.6875 (5.5) gives 6.
            nImageIndex = CInt(m_nFractionComplete * 8)

            ' Rounding can reach 8 before the fraction is full, e.g. 0.95 scales to 7.6 and rounds
            ' to 8; this step holds it at 7, so the result is 15 rather than 16 and only a
            ' fraction of exactly 1 reaches the full step.
            If nImageIndex = 8 And m_nFractionComplete < 1 Then
                nImageIndex = 7
            End If

            If nImageIndex = 8 And m_nFractionComplete = 1 Then
                nImageIndex = 8
            End If

            ' Only a full step of 8 can be lifted, so IsComplete matters only when
            ' FractionComplete is 1: it then becomes 18 and is returned as 26, while with
            ' IsComplete False the result is 16.
            If nImageIndex = 8 And m_bIsComplete = True Then
                nImageIndex = 18
            End If

            ' Offsets every result by 8, so a fraction of 0 returns 8.
            nImageIndex = nImageIndex + 8

            Return nImageIndex
        End Get
    End Property

    Public Property IsComplete() As Boolean
        Get
            Return m_bIsComplete
        End Get
        Set(ByVal Value As Boolean)
            m_bIsComplete = Value
        End Set
    End Property

    Public Property PageNumber() As Integer
        Get
            Return m_nPageNumber
        End Get
        Set(ByVal Value As Integer)
            m_nPageNumber = Value
        End Set
    End Property

    ' Generates the RTF from XML transform
    Public Sub SetClauseRTF(
            ByVal objXMLPrintXML As System.Xml.XmlDocument,
            ByVal objXSLDom As System.Xml.Xsl.XslCompiledTransform,
            Optional ByVal strClausePointer As String = "")

        Dim objStringWriter As System.IO.StringWriter = New System.IO.StringWriter()

        ' An empty or omitted pointer falls back to the stored ClausePointer, so that property
        ' must be set first when calling without the third argument.
        If strClausePointer = "" Then
            strClausePointer = Me.m_strClausePointer
        End If

        ' The attribute is written on the caller's document and stays there after return, so one
        ' document can be reused for many items, each call replacing the previous value. The
        ' document needs a root element, because DocumentElement is Nothing otherwise.
        objXMLPrintXML.DocumentElement.SetAttribute("ThisClauseOnly", strClausePointer)

        ' Runs the stylesheet with no argument list and writes its whole output into the
        ' StringWriter; that text becomes the clause RTF.
        objXSLDom.Transform(objXMLPrintXML, Nothing, objStringWriter)

        m_strClauseBodyRTF = objStringWriter.ToString

    End Sub

    ' Allows RTF to be passed
    Public Sub SetClauseRTF(ByVal strClauseRTF As String)
        ' Stores the text as given, replacing any earlier transform output.
        m_strClauseBodyRTF = strClauseRTF
    End Sub

    ''' <summary>
    ''' Empty until one of the SetClauseRTF overloads has run.
    ''' </summary>
    Public ReadOnly Property ClauseRTF() As String
        Get
            Return m_strClauseBodyRTF
        End Get
    End Property

    Public Property SectionRevisionPurpose() As String
        Get
            Return m_strSectionRevisionPurpose
        End Get
        Set(ByVal Value As String)
            m_strSectionRevisionPurpose = Value
        End Set
    End Property

    Public Property IsSchedule() As Boolean
        Get
            Return m_bIsSchedule
        End Get
        Set(ByVal Value As Boolean)
            m_bIsSchedule = Value
        End Set
    End Property

    Public ReadOnly Property SectionStatus() As String
        Get
            Return m_strSectionStatus
        End Get
    End Property

    Public Property RequiresSave() As Boolean
        Get
            Return m_bRequiresSave
        End Get
        Set(ByVal Value As Boolean)
            m_bRequiresSave = Value
        End Set
    End Property

    Public Property RequiresRevision() As Boolean
        Get
            Return m_bRequiresRevision
        End Get
        Set(ByVal Value As Boolean)
            m_bRequiresRevision = Value
        End Set
    End Property

    Public Property IsSelectedForPrinting() As Boolean
        Get
            Return m_bSelectedForPrinting
        End Get
        Set(ByVal Value As Boolean)
            m_bSelectedForPrinting = Value
        End Set
    End Property

    Public Property RevisionCode() As String
        Get
            Return m_strRevisionCode
        End Get
        Set(ByVal Value As String)
            m_strRevisionCode = Value
        End Set
    End Property

    Public Property RevisionTitle() As String
        Get
            Return m_strRevisionTitle
        End Get
        Set(ByVal Value As String)
            m_strRevisionTitle = Value
        End Set
    End Property

    Public Property RevisionDate() As String
        Get
            Return m_strRevisionDate
        End Get
        Set(ByVal Value As String)
            m_strRevisionDate = Value
        End Set
    End Property

    Public Property IsClauseHeading() As Boolean
        Get
            Return m_bIsClauseHeading
        End Get
        Set(ByVal Value As Boolean)
            m_bIsClauseHeading = Value
        End Set
    End Property

    Public Property HeadingHasClauseBody() As Boolean
        Get
            Return m_bClauseHeadingHasBody
        End Get
        Set(ByVal Value As Boolean)
            m_bClauseHeadingHasBody = Value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Derives the status text from the worksection, read through SpecData2.IWorksection. A
    ''' FractionComplete of exactly 1 with IsSignedOff gives "Signed Off", exactly 1 without it
    ''' gives "Complete, but not signed off", and anything else, 0.99 included, gives "Incomplete".
    ''' </summary>
    <CLSCompliant(False)>
    Public Sub SetSectionStatus(ByVal objSection As SpecData2.Worksection)
        Dim strStatus As String = ""

        ' A Nothing section leaves strStatus empty, and the assignment below still runs, so any
        ' earlier status is cleared.
        If Not objSection Is Nothing Then
            If CType(objSection, SpecData2.IWorksection).FractionComplete = 1 Then
                If CType(objSection, SpecData2.IWorksection).IsSignedOff Then
                    strStatus = "Signed Off"
                Else
                    strStatus = "Complete, but not signed off"
                End If
            Else
                strStatus = "Incomplete"
            End If
        End If

        m_strSectionStatus = strStatus
    End Sub

#End Region

End Class
