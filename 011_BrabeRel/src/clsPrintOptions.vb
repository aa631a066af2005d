' Carries the settings the print engine reads while producing a report: which clauses and sections
' to include, which title, contents, separator, revision and schedule pages to show, header and
' footer placement, cash columns, page numbering, export format and an optional tender summary.
' The constructor is the only place that sets the content switches, which are all read-only
' properties, so a different selection needs a new instance. Margins, print width, indent and the
' page counts stay writable for values worked out after construction. Only the cash column width
' is converted on the way in; every other argument is stored as passed.
Imports MelreRix.modPublicValues

''' <summary>
''' CLASS        : BrabeRel.clsPrintOptions
'''
''' Description  : This class holds basic details required by the print engine
'''                to use when 'printing'.
'''
''' Changes      : 26.09.03 - Added ShowTitlePage()
''' </summary>
Public Class clsPrintOptions

#Region "Constants"

    ''' <summary>
    ''' Twips per inch; together with the next constant this turns centimetres into inches for the
    ''' cash column width.
    ''' </summary>
    Private Const TWIPS_TOINCHES As Integer = 1440
    ''' <summary>
    ''' Twips per centimetre, rounded to a whole number.
    ''' </summary>
    Private Const TWIPS_TOCM As Integer = 567

#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Initialisers here matter only for fields the constructor does not assign; every field that
    ''' has a matching parameter is overwritten by that parameter.
    ''' </summary>
    Private m_bPrintSelectedSections As Boolean = True
    Private m_bPrintIncludedClauses As Boolean = True
    Private m_bPrintPendingClauses As Boolean = True
    Private m_bPrintExcludedClauses As Boolean = False
    Private m_bShowGroupSeparator As Boolean = False
    Private m_bShowSectionSeparator As Boolean = False
    ''' <summary>
    ''' Zero cast to the enum, matching the constructor's default of 0 for the report type.
    ''' </summary>
    Private m_SMReportType As SpecData2.smReportType = CType(0, SpecData2.smReportType)
    Private m_bShowTitlePage As Boolean = True
    Private m_bShowCustomTitlePage As Boolean = False
    Private m_bShowRevisionSummary As Boolean = False
    Private m_bShowDocumentSubtitle As Boolean = False
    Private m_strDocumentSubtitle As String = ""
    Private m_bShowTableOfContents As Boolean = False
    Private m_bStartSectionsOnNewPage As Boolean = False
    Private m_bShowClauseChanges As Boolean = False
    Private m_strCustomTitlePagePath As String = ""
    Private m_bShowHeaderAndFooterOnTitlePage As Boolean = False
    Private m_bShowHeaderAndFooterOnTableOfContentsPage As Boolean = False
    Private m_bShowHeaderAndFooterOnSeparatorPages As Boolean = False
    Private m_bShowHeaderAndFooterOnMainReport As Boolean = True
    Private m_strDocumentTitle As String = ""
    Private m_bIsPrelims As Boolean = False
    Private m_nCashColumnCount As Integer = 0
    Private m_nStartPageOffset As Integer = 0
    Private m_bSectionSpecificPageNumbering As Boolean = False
    ''' <summary>
    ''' Held in inches after the constructor's conversion, unlike the margins, which keep whatever
    ''' unit they were given in.
    ''' </summary>
    Private m_nCashColumnWidth As Single = 0
    Private m_nTopMargin As Single = 0
    Private m_nLeftMargin As Single = 0
    Private m_nBottomMargin As Single = 0
    Private m_nRightMargin As Single = 0
    ''' <summary>
    ''' Double field behind the Integer PrintWidth property; nothing else in the class assigns it.
    ''' </summary>
    Private m_nPrintWidth As Double = 0
    ''' <summary>
    ''' Page counts are not constructor parameters; they start at 0 and are filled in through their
    ''' setters.
    ''' </summary>
    Private m_nPageTotal As Integer = 0
    Private m_nCustomTitlePageCount As Integer = 0
    Private m_nTitlePageCount As Integer = 0
    Private m_bShowSchedulesOnAppendix As Boolean = False
    Private m_bShowSchedulesOnTOC As Boolean = False
    ''' <summary>
    ''' PDF is the default both here and for the constructor's parameter, so an instance built
    ''' without that argument exports as PDF.
    ''' </summary>
    Private m_enuExportType As ExportType = ExportType.PDF
    Private m_bShowSectionRevisionHistory As Boolean = False
    Private m_nIndent As Single = 0
    Private m_nTOCPageCount As Integer = 0
    Private m_bShowClauseRevisionHighlights As Boolean = False
    ''' <summary>
    ''' This field, the dialog title and the emulated product sit outside the constructor and are
    ''' set only through their properties.
    ''' </summary>
    Private m_bPreviewForPerspective As Boolean = False
    Private m_strDialogTitle As String = ""
    ''' <summary>
    ''' No initialiser, so it holds its type's default value until PerspectiveEmulateProduct is
    ''' assigned.
    ''' </summary>
    Private m_objPerspectiveEmulateProduct As ProductType
    Private m_bIncludeTenderSummary As Boolean = False
    ''' <summary>
    ''' May stay Nothing even when IncludeTenderSummary is True, because the two come from separate
    ''' arguments; callers reading TenderSummaryXML should check it for Nothing.
    ''' </summary>
    Private m_xmlTenderSummary As Xml.XmlDocument = Nothing

#End Region

#Region "Properties"

    Public ReadOnly Property PrintSelectedSections() As Boolean
        Get
            Return m_bPrintSelectedSections
        End Get
    End Property

    Public ReadOnly Property PrintIncludedClauses() As Boolean
        Get
            Return m_bPrintIncludedClauses
        End Get
    End Property

    Public ReadOnly Property PrintPendingClauses() As Boolean
        Get
            Return m_bPrintPendingClauses
        End Get
    End Property

    Public ReadOnly Property PrintExcludedClauses() As Boolean
        Get
            Return m_bPrintExcludedClauses
        End Get
    End Property

    Public ReadOnly Property ShowGroupSeparator() As Boolean
        Get
            Return m_bShowGroupSeparator
        End Get
    End Property

    Public ReadOnly Property ShowSectionSeparator() As Boolean
        Get
            Return m_bShowSectionSeparator
        End Get
    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property ReportType() As SpecData2.smReportType
        Get
            Return m_SMReportType
        End Get
    End Property

    Public ReadOnly Property ShowDocumentSubtitle() As Boolean
        Get
            Return m_bShowDocumentSubtitle
        End Get
    End Property

    ''' <summary>
    ''' The subtitle text is kept even when ShowDocumentSubtitle is False; the flag and the text are
    ''' stored independently.
    ''' </summary>
    Public ReadOnly Property DocumentSubtitle() As String
        Get
            Return m_strDocumentSubtitle
        End Get
    End Property

    ''' <summary>
    ''' The standard and custom title page flags are stored independently, so both can be True; this
    ''' class does not choose between them.
    ''' </summary>
    Public ReadOnly Property ShowTitlePage() As Boolean
        Get
            Return m_bShowTitlePage
        End Get
    End Property

    Public ReadOnly Property ShowCustomTitlePage() As Boolean
        Get
            Return m_bShowCustomTitlePage
        End Get
    End Property

    ''' <summary>
    ''' Stored whether or not ShowCustomTitlePage is True, and nothing here checks that the path is
    ''' non-empty when the flag is set.
    ''' </summary>
    Public ReadOnly Property CustomTitlePagePath() As String
        Get
            Return m_strCustomTitlePagePath
        End Get
    End Property

    Public ReadOnly Property ShowRevisionSummary() As Boolean
        Get
            Return m_bShowRevisionSummary
        End Get
    End Property

    Public ReadOnly Property ShowTableOfContents() As Boolean
        Get
            Return m_bShowTableOfContents
        End Get
    End Property

    Public ReadOnly Property StartSectionsOnNewPage() As Boolean
        Get
            Return m_bStartSectionsOnNewPage
        End Get
    End Property

    Public ReadOnly Property ShowClauseChanges() As Boolean
        Get
            Return m_bShowClauseChanges
        End Get
    End Property

    Public ReadOnly Property ShowSectionRevisionHistory() As Boolean
        Get
            Return m_bShowSectionRevisionHistory
        End Get
    End Property

    Public ReadOnly Property ShowClauseRevisionHighlights() As Boolean
        Get
            Return m_bShowClauseRevisionHighlights
        End Get
    End Property

    Public ReadOnly Property ShowHeaderAndFooterOnTitlePage() As Boolean
        Get
            Return m_bShowHeaderAndFooterOnTitlePage
        End Get
    End Property

    Public ReadOnly Property ShowHeaderAndFooterOnTableOfContentsPage() As Boolean
        Get
            Return m_bShowHeaderAndFooterOnTableOfContentsPage
        End Get
    End Property

    Public ReadOnly Property ShowHeaderAndFooterOnSeparatorPages() As Boolean
        Get
            Return m_bShowHeaderAndFooterOnSeparatorPages
        End Get
    End Property

    Public ReadOnly Property ShowHeaderAndFooterOnMainReport() As Boolean
        Get
            Return m_bShowHeaderAndFooterOnMainReport
        End Get
    End Property

    Public ReadOnly Property IsPrelims() As Boolean
        Get
            Return m_bIsPrelims
        End Get
    End Property

    Public ReadOnly Property DocumentTitle() As String
        Get
            Return m_strDocumentTitle
        End Get
    End Property

    ''' <summary>
    ''' Reports the flag as the text "True" or "False" rather than a Boolean. Any count above 0
    ''' gives "True", so a count of 0 or a negative count gives "False".
    ''' </summary>
    Public ReadOnly Property ShowCashColumns() As String
        Get
            If m_nCashColumnCount > 0 Then
                Return "True"
            Else
                Return "False"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Stored as passed, including 0 and negative values; this class does not apply it to any page
    ''' number.
    ''' </summary>
    Public ReadOnly Property StartPageOffset() As Integer
        Get
            Return m_nStartPageOffset
        End Get
    End Property

    Public ReadOnly Property SectionSpecificPageNumbering() As Boolean
        Get
            Return m_bSectionSpecificPageNumbering
        End Get
    End Property

    ''' <summary>
    ''' Returns the width in inches as converted by the constructor, not the value that was passed
    ''' in.
    ''' </summary>
    Public ReadOnly Property CashColumnWidth() As Single
        Get
            Return m_nCashColumnWidth
        End Get
    End Property

    ''' <summary>
    ''' The raw count from which ShowCashColumns is derived.
    ''' </summary>
    Public ReadOnly Property CashColumnCount() As Integer
        Get
            Return m_nCashColumnCount
        End Get
    End Property

    ''' <summary>
    ''' Margins pass through unconverted in the caller's unit; the setters let a caller adjust them
    ''' after construction.
    ''' </summary>
    Public Property TopMargin() As Single
        Get
            Return m_nTopMargin
        End Get
        Set(ByVal Value As Single)
            m_nTopMargin = Value
        End Set
    End Property

    Public Property LeftMargin() As Single
        Get
            Return m_nLeftMargin
        End Get
        Set(ByVal Value As Single)
            m_nLeftMargin = Value
        End Set
    End Property

    Public Property BottomMargin() As Single
        Get
            Return m_nBottomMargin
        End Get
        Set(ByVal Value As Single)
            m_nBottomMargin = Value
        End Set
    End Property

    Public Property RightMargin() As Single
        Get
            Return m_nRightMargin
        End Get
        Set(ByVal Value As Single)
            m_nRightMargin = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter widens to Double and the getter converts back with CType, so a width of 9000
    ''' reads back as 9000.
    ''' </summary>
    Public Property PrintWidth() As Integer
        Get
            Return CType(m_nPrintWidth, Integer)
        End Get
        Set(ByVal nWidth As Integer)
            m_nPrintWidth = nWidth
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0, and nothing in this class computes it, so it holds whatever total a caller last
    ''' stored.
    ''' </summary>
    Public Property PageTotal() As Integer
        Get
            Return m_nPageTotal
        End Get
        Set(ByVal Value As Integer)
            m_nPageTotal = Value
        End Set
    End Property

    Public Property CustomTitlePageCount() As Integer
        Get
            Return m_nCustomTitlePageCount
        End Get
        Set(ByVal Value As Integer)
            m_nCustomTitlePageCount = Value
        End Set
    End Property

    Public Property TitlePageCount() As Integer
        Get
            Return m_nTitlePageCount
        End Get
        Set(ByVal Value As Integer)
            m_nTitlePageCount = Value
        End Set
    End Property

    Public Property TOCPageCount() As Integer
        Get
            Return m_nTOCPageCount
        End Get
        Set(ByVal value As Integer)
            m_nTOCPageCount = value
        End Set
    End Property

    Public ReadOnly Property ShowSchedulesOnTOC() As Boolean
        Get
            Return m_bShowSchedulesOnTOC
        End Get
    End Property

    Public ReadOnly Property ShowSchedulesOnAppendix() As Boolean
        Get
            Return m_bShowSchedulesOnAppendix
        End Get
    End Property

    Public ReadOnly Property ExportingType() As ExportType
        Get
            Return m_enuExportType
        End Get
    End Property

    Public Property Indent() As Single
        Get
            Return m_nIndent
        End Get
        Set(ByVal Value As Single)
            m_nIndent = Value
        End Set
    End Property

    Public ReadOnly Property IncludeTenderSummary() As Boolean
        Get
            Return m_bIncludeTenderSummary
        End Get
    End Property

    ''' <summary>
    ''' Returns the same document object that was passed to the constructor, so changes made through
    ''' it affect what this instance holds.
    ''' </summary>
    Public ReadOnly Property TenderSummaryXML() As Xml.XmlDocument
        Get
            Return m_xmlTenderSummary
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Every parameter is optional, so callers can name just the ones they change. Each is copied
    ''' into its field, and the cash column width is the only one transformed. The
    ''' CLSCompliant(False) mark matches the other members whose signatures use SpecData2 types.
    ''' </summary>
    <CLSCompliant(False)>
    Public Sub New(
        Optional ByVal bPrintIncludedClauses As Boolean = True,
        Optional ByVal bPrintPendingClauses As Boolean = True,
        Optional ByVal bPrintExcludedClauses As Boolean = False,
        Optional ByVal bShowGroupSeparator As Boolean = False,
        Optional ByVal bShowSectionSeparator As Boolean = False,
        Optional ByVal SMReportType As SpecData2.smReportType = 0,
        Optional ByVal bShowDocumentSubtitle As Boolean = False,
        Optional ByVal strDocumentSubtitle As String = "",
        Optional ByVal bShowTitlePage As Boolean = True,
        Optional ByVal bShowRevisionSummary As Boolean = False,
        Optional ByVal bPrintSelectedSections As Boolean = False,
        Optional ByVal bShowTableOfContents As Boolean = False,
        Optional ByVal bStartSectionsOnNewPage As Boolean = False,
        Optional ByVal bShowClauseChanges As Boolean = False,
        Optional ByVal bShowCustomTitlePage As Boolean = False,
        Optional ByVal strCustomTitlePagePath As String = "",
        Optional ByVal bShowHeaderAndFooterOnTitlePage As Boolean = False,
        Optional ByVal bShowHeaderAndFooterOnTableOfContentsPage As Boolean = False,
        Optional ByVal bShowHeaderAndFooterOnSeparatorPages As Boolean = False,
        Optional ByVal bShowHeaderAndFooterOnMainReport As Boolean = True,
        Optional ByVal strDocumentTitle As String = "",
        Optional ByVal bIsPrelims As Boolean = False,
        Optional ByVal nCashColumnCount As Integer = 0,
        Optional ByVal nStartPageOffset As Integer = 0,
        Optional ByVal bSectionSpecificPageNumbering As Boolean = False,
        Optional ByVal nCashColumnWidth As Single = 0,
        Optional ByVal nTopMargin As Single = 0,
        Optional ByVal nLeftMargin As Single = 0,
        Optional ByVal nBottomMargin As Single = 0,
        Optional ByVal nRightMargin As Single = 0,
        Optional ByVal bShowSchedulesOnTOC As Boolean = False,
        Optional ByVal bShowSchedulesOnAppendix As Boolean = False,
        Optional ByVal enuExportType As ExportType = ExportType.PDF,
        Optional ByVal bShowSectionRevisionHistory As Boolean = False,
        Optional ByVal nIndent As Single = 0,
        Optional ByVal bShowClauseRevisionHighlights As Boolean = False,
        Optional ByVal bIncludeTenderSummary As Boolean = False,
        Optional xmlTenderSummary As Xml.XmlDocument = Nothing
    )

        m_bPrintIncludedClauses = bPrintIncludedClauses
        m_bPrintPendingClauses = bPrintPendingClauses
        m_bPrintExcludedClauses = bPrintExcludedClauses
        m_bShowGroupSeparator = bShowGroupSeparator
        m_bShowSectionSeparator = bShowSectionSeparator
        m_SMReportType = SMReportType
        m_bShowDocumentSubtitle = bShowDocumentSubtitle
        m_strDocumentSubtitle = strDocumentSubtitle
        m_bShowTitlePage = bShowTitlePage
        m_bShowRevisionSummary = bShowRevisionSummary
        ' When the argument is omitted this becomes False, so the field's True initialiser never
        ' takes effect.
        m_bPrintSelectedSections = bPrintSelectedSections
        m_bShowTableOfContents = bShowTableOfContents
        m_bStartSectionsOnNewPage = bStartSectionsOnNewPage
        m_bShowClauseChanges = bShowClauseChanges
        m_bShowCustomTitlePage = bShowCustomTitlePage
        m_strCustomTitlePagePath = strCustomTitlePagePath
        m_bShowHeaderAndFooterOnTitlePage = bShowHeaderAndFooterOnTitlePage
        m_bShowHeaderAndFooterOnTableOfContentsPage = bShowHeaderAndFooterOnTableOfContentsPage
        m_bShowHeaderAndFooterOnSeparatorPages = bShowHeaderAndFooterOnSeparatorPages
        m_bShowHeaderAndFooterOnMainReport = bShowHeaderAndFooterOnMainReport
        m_strDocumentTitle = strDocumentTitle
        m_bIsPrelims = bIsPrelims
        m_nCashColumnCount = nCashColumnCount
        m_nStartPageOffset = nStartPageOffset
        m_bSectionSpecificPageNumbering = bSectionSpecificPageNumbering
        ' Multiplies by 567 and divides by 1440, turning centimetres into inches: 2.54 gives about
        ' 1.0001, and 5 gives about 1.97. The division is floating-point, so no fraction is lost.
        m_nCashColumnWidth = nCashColumnWidth * TWIPS_TOCM / TWIPS_TOINCHES
        m_nTopMargin = nTopMargin
        m_nLeftMargin = nLeftMargin
        m_nBottomMargin = nBottomMargin
        m_nRightMargin = nRightMargin
        m_bShowSchedulesOnTOC = bShowSchedulesOnTOC
        m_bShowSchedulesOnAppendix = bShowSchedulesOnAppendix
        m_enuExportType = enuExportType
        m_bShowSectionRevisionHistory = bShowSectionRevisionHistory
        m_nIndent = nIndent
        m_bShowClauseRevisionHighlights = bShowClauseRevisionHighlights
        m_bIncludeTenderSummary = bIncludeTenderSummary
        m_xmlTenderSummary = xmlTenderSummary
    End Sub

#End Region

    ''' <summary>
    ''' Can be read and written freely after construction, unlike the content switches above; it is
    ''' False until set.
    ''' </summary>
    Public Property PreviewForPerspective() As Boolean
        Get
            Return m_bPreviewForPerspective
        End Get
        Set(ByVal bValue As Boolean)
            m_bPreviewForPerspective = bValue
        End Set
    End Property

    Public Property DialogTitle() As String
        Get
            Return m_strDialogTitle
        End Get
        Set(ByVal Value As String)
            m_strDialogTitle = Value
        End Set
    End Property

    Public Property PerspectiveEmulateProduct() As ProductType
        Get
            Return m_objPerspectiveEmulateProduct
        End Get
        Set(ByVal Value As ProductType)
            m_objPerspectiveEmulateProduct = Value
        End Set
    End Property
End Class
