' Prints a Specification as an ActiveReports document in which each FetchData record is one
' section, walked group by group through MoveToNextSection and MoveToNextGroup over collections
' built from the groups XML and filtered by the sections to print. For each section,
' GroupHeader2_Format prepares the revision history and clause-change subreports and the revision
' highlight text, and GroupHeader3_Format turns the section's print XML into an arContent
' subreport using a shared compiled XSLT. Header and footer events fill RTF fields for section,
' document and page numbering, while separator pages, bookmarks and cash-column pages are recorded
' as the body is laid out. ReportStart inserts a provisional title page and table of contents so
' their page counts are known while body pages are numbered. ReportEnd swaps them for versions
' built from the collected bookmarks, draws cash columns and appends a tender summary, with the
' shared clsPrintOptions object carrying page counts between these stages.
Imports System.Convert
Imports System.Math
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports SpecData2
Imports MelreRix.modPublicValues
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports DataDynamics.ActiveReports.Section
Imports DataDynamics.ActiveReports.Data
Imports DataDynamics.ActiveReports.DataSources

''' <summary>
''' Report over one Specification: the constructor loads the layout and applies print options, then
''' the ActiveReports engine drives the event handlers below in its own order, and the class keeps
''' its iteration position and page bookkeeping in the fields that follow.
''' </summary>
Public Class arMainReport
    Inherits ActiveReport

#Region " Report Sections And Controls "

    ''' <summary>
    ''' The sections are declared WithEvents so the Handles clauses below can bind to them; they
    ''' stay Nothing until InitializeReport pulls them out of the loaded layout by name.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader2 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader4 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader3 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter3 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter4 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing
    ''' <summary>
    ''' Controls are bound in InitializeReport by their position in each section's Controls list, so
    ''' reordering controls in the layout file changes which field each of these refers to.
    ''' </summary>
    Private rptTableOfContents As DataDynamics.ActiveReports.SubReport
    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private lblPage As DataDynamics.ActiveReports.Label
    Private txtPageNumber As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private txtPageTotal As DataDynamics.ActiveReports.TextBox
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPageTotalForSection As DataDynamics.ActiveReports.TextBox
    Private lnHeader As DataDynamics.ActiveReports.Line
    Private txtGroupKey As DataDynamics.ActiveReports.TextBox
    Private txtGroupTitle As DataDynamics.ActiveReports.TextBox
    Private txtSectionKey As DataDynamics.ActiveReports.TextBox
    Private txtSectionTitle As DataDynamics.ActiveReports.TextBox
    Private rptRevisionChanges As DataDynamics.ActiveReports.SubReport
    Private rptRevisionHistory As DataDynamics.ActiveReports.SubReport
    Private txtRevisionTitle As DataDynamics.ActiveReports.TextBox
    Private txtSectionTitle2 As DataDynamics.ActiveReports.TextBox
    Private rptContent As DataDynamics.ActiveReports.SubReport
    Private txtClauseNumber As DataDynamics.ActiveReports.TextBox
    Private txtClauseBody As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    ''' <summary>
    ''' Placed in the page footer and set to four spaces on every page by PageFooter_BeforePrint.
    ''' </summary>
    Private rtfCashColumnTitleAlignFixer As DataDynamics.ActiveReports.RichTextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private txtPageNumber2 As DataDynamics.ActiveReports.TextBox
    Private Label6 As DataDynamics.ActiveReports.Label
    Private txtPageTotal2 As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private txtPageTotalForSection2 As DataDynamics.ActiveReports.TextBox
    Private lnFooter As DataDynamics.ActiveReports.Line
    Private rptSchedulesAppendix As DataDynamics.ActiveReports.SubReport

#End Region

#Region " Class Variables "

    ''' <summary>
    ''' Source of groups, sections, revisions and page layout; also passed to the title page, table
    ''' of contents, appendix and tender summary subreports.
    ''' </summary>
    Private m_objSpecification As Specification
    Private m_objStyleSheet As SpecData2.StyleSheet
    ''' <summary>
    ''' Items of type clsItemDetails; filters which sections MoveToNextGroup loads and is read in
    ''' order by ReportStart to build the provisional table of contents.
    ''' </summary>
    Private m_colSectionsToPrint As Collection
    Private m_colSchedulesToPrint As Collection
    ''' <summary>
    ''' Groups to print, from GetGroupsCollection; indexed from 1 because it is a VB Collection.
    ''' </summary>
    Private m_colGroups As Collection
    Private m_objCurrentGroupItem As clsItemDetails
    ''' <summary>
    ''' 1-based index of the current group in m_colGroups; 0 means no group has been fetched yet,
    ''' and MoveToNextGroup stops once it reaches the collection count.
    ''' </summary>
    Private m_nCurrentGroupIndex As Integer = 0
    ''' <summary>
    ''' Running count of groups whose key ends in "A", used to label the second and later such
    ''' groups as "A(2)", "A(3)" and so on.
    ''' </summary>
    Private m_intAGroupCount As Integer = 0
    ''' <summary>
    ''' Sections of the current group, reloaded by MoveToNextGroup each time the group changes.
    ''' </summary>
    Private m_colSections As Collection
    Private m_objCurrentSectionItem As clsItemDetails
    ''' <summary>
    ''' Copy of the current section taken when the page header formats, so header and footer fields
    ''' on one page describe the same section.
    ''' </summary>
    Private m_objHeaderFooterSectionItem As clsItemDetails
    ''' <summary>
    ''' 1-based position in m_colSections; reset to 0 whenever a new group starts.
    ''' </summary>
    Private m_nCurrentSectionIndex As Integer = 0
    ''' <summary>
    ''' True until the first section's content header formats; while true, separator pages are
    ''' recorded as PageNumber - 1 instead of PageNumber.
    ''' </summary>
    Private m_bFirstSection As Boolean = True
    Private m_colClauses As Collection
    Private m_objCurrentClauseItem As clsItemDetails
    Private m_nCurrentClauseIndex As Integer = 0
    Private m_objPrintOptions As clsPrintOptions
    ''' <summary>
    ''' Group and section items in the order their headers printed, each stamped with its
    ''' PageNumber; becomes the input of the final table of contents in ReportEnd.
    ''' </summary>
    Private m_colBookmarks As Collection
    ''' <summary>
    ''' Page numbers of group separator pages, checked by IsGroupPageSeparator and IsPageSeparator
    ''' to blank headers, footers and page numbers on those pages.
    ''' </summary>
    Private m_colGroupSeparatorPages As Collection
    Private m_colSectionSeparatorPages As Collection
    ''' <summary>
    ''' Group part of the nested bookmark text; set when the group header prints, or from the raw
    ''' key and title when group separators are off.
    ''' </summary>
    Private m_strGroupHeader1BookmarkText As String
    ''' <summary>
    ''' Next free slot in m_nCashColumnPages.
    ''' </summary>
    Private m_nCashColumnIndex As Integer
    ''' <summary>
    ''' 1-based page numbers, counted through the title and table of contents pages, on which
    ''' DrawCashColumns draws the columns; filled one section at a time by GroupFooter3_BeforePrint.
    ''' </summary>
    Private m_nCashColumnPages() As Integer
    Private m_nCashColumnPageStart As Integer
    Private m_nCashColumnPageEnd As Integer

    ''' <summary>
    ''' Raised each time a section becomes current, with its group and section keys, and once data
    ''' runs out and again when the report ends.
    ''' </summary>
    Public Event ProgressBarUpdate(ByVal strGroupKey As String, ByVal strSectionKey As String)
    Public Event ProgressBarClose()

    ''' <summary>
    ''' Set by SetPageNumbers in the page header's BeforePrint and read by the page footer's
    ''' BeforePrint, so the header event must run first on a page for the footer to match it.
    ''' </summary>
    Private m_bHideHeaderFooterOnCurrentPage As Boolean
    ''' <summary>
    ''' Guards the one-time 0.2 inch growth of the page footer for cash columns; without it each
    ''' page header would push the footer further down.
    ''' </summary>
    Private m_bCashColumnFooterSet As Boolean = False
    ''' <summary>
    ''' Compiled once and shared by all instances of this report; set back to Nothing when loading
    ''' fails, so the next construction tries again.
    ''' </summary>
    Private Shared m_XSLDom As XslCompiledTransform
    Private m_colRevisedClauses As Collection
    ''' <summary>
    ''' Revision highlight text passed to arContent for the current section; rebuilt from
    ''' m_strRevisionText_Original by GroupHeader2_Format for each section.
    ''' </summary>
    Private m_strRevisionText As String
    Private m_strRevisionText_Original As String

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The layout must be loaded before InitializeCustom runs, because that method resizes, hides
    ''' and fills controls that only exist once InitializeReport has bound them.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByRef objSpecification As Specification, _
                   Optional ByVal colSectionsToPrint As Collection = Nothing, _
                   Optional ByVal colSchedulesToPrint As Collection = Nothing, _
                   Optional ByVal objPrintOptions As clsPrintOptions = Nothing)

        MyBase.New()
        InitializeReport()
        Me.InitializeCustom(objSpecification, colSectionsToPrint, colSchedulesToPrint, objPrintOptions)
    End Sub

#End Region

#Region " Initialise Report Methods "

    ''' <summary>
    ''' Loads the embedded layout resource and binds the section and control fields by section name
    ''' and control index; any change to the layout's control order must be mirrored here.
    ''' </summary>
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, _
            "BrabeRel.arMainReport.rpx")
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), GroupHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), GroupHeader)
        Me.GroupHeader4 = CType(Me.Sections("GroupHeader4"), GroupHeader)
        Me.GroupHeader3 = CType(Me.Sections("GroupHeader3"), GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), Detail)
        Me.GroupFooter3 = CType(Me.Sections("GroupFooter3"), GroupFooter)
        Me.GroupFooter4 = CType(Me.Sections("GroupFooter4"), GroupFooter)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), ReportFooter)

        rptTableOfContents = CType(Me.ReportHeader.Controls(0), SubReport)
        rtfHeaderLeft = CType(Me.PageHeader.Controls(0), RichTextBox)
        rtfHeaderRight = CType(Me.PageHeader.Controls(1), RichTextBox)
        rtfHeaderCentre = CType(Me.PageHeader.Controls(2), RichTextBox)
        lblPage = CType(Me.PageHeader.Controls(3), Label)
        txtPageNumber = CType(Me.PageHeader.Controls(4), TextBox)
        Label1 = CType(Me.PageHeader.Controls(5), Label)
        txtPageTotal = CType(Me.PageHeader.Controls(6), TextBox)
        Label4 = CType(Me.PageHeader.Controls(7), Label)
        txtPageTotalForSection = CType(Me.PageHeader.Controls(8), TextBox)
        lnHeader = CType(Me.PageHeader.Controls(9), Line)
        txtGroupKey = CType(Me.GroupHeader1.Controls(0), TextBox)
        txtGroupTitle = CType(Me.GroupHeader1.Controls(1), TextBox)
        txtSectionKey = CType(Me.GroupHeader2.Controls(0), TextBox)
        txtSectionTitle = CType(Me.GroupHeader2.Controls(1), TextBox)
        rptRevisionChanges = CType(Me.GroupHeader2.Controls(2), SubReport)
        rptRevisionHistory = CType(Me.GroupHeader2.Controls(3), SubReport)
        txtRevisionTitle = CType(Me.GroupHeader2.Controls(4), TextBox)
        txtSectionTitle2 = CType(Me.GroupHeader3.Controls(0), TextBox)
        rptContent = CType(Me.GroupHeader3.Controls(1), SubReport)
        txtClauseNumber = CType(Me.Detail.Controls(0), TextBox)
        txtClauseBody = CType(Me.Detail.Controls(1), RichTextBox)
        rtfFooterLeft = CType(Me.PageFooter.Controls(0), RichTextBox)
        rtfFooterCentre = CType(Me.PageFooter.Controls(1), RichTextBox)
        rtfFooterRight = CType(Me.PageFooter.Controls(2), RichTextBox)
        rtfCashColumnTitleAlignFixer = CType(Me.PageFooter.Controls(3), RichTextBox)
        Label5 = CType(Me.PageFooter.Controls(4), Label)
        txtPageNumber2 = CType(Me.PageFooter.Controls(5), TextBox)
        Label6 = CType(Me.PageFooter.Controls(6), Label)
        txtPageTotal2 = CType(Me.PageFooter.Controls(7), TextBox)
        Label7 = CType(Me.PageFooter.Controls(8), Label)
        txtPageTotalForSection2 = CType(Me.PageFooter.Controls(9), TextBox)
        lnFooter = CType(Me.PageFooter.Controls(10), Line)
        rptSchedulesAppendix = CType(Me.ReportFooter.Controls(0), SubReport)

    End Sub

    ''' <summary>
    ''' Stores the inputs, supplies default print options, loads the shared XSLT once, and then
    ''' applies separator visibility, header and footer text, page numbering mode, margins, styles
    ''' and control sizes, in that order.
    ''' </summary>
    Private Sub InitializeCustom(ByVal objSpecification As Specification, _
                                 ByVal colSectionsToPrint As Collection, _
                                 Optional ByVal colSchedulesToPrint As Collection = Nothing, _
                                 Optional ByVal objPrintOptions As clsPrintOptions = Nothing)

        Dim objAssembly As Assembly = Assembly.GetExecutingAssembly
        ' The stylesheet resource name is built from the executing assembly's name; the stream is
        ' opened even when the transform is already cached and is closed further down either way.
        Dim objStream As Stream = objAssembly.GetManifestResourceStream( _
            Reflection.Assembly.GetExecutingAssembly.GetName.Name.ToString _
            + ".PrintXmlToRtf.xsl")

        m_objSpecification = objSpecification
        m_objStyleSheet = objSpecification.StyleSheet
        m_colSectionsToPrint = colSectionsToPrint
        m_colSchedulesToPrint = colSchedulesToPrint
        m_objPrintOptions = objPrintOptions
        If m_objPrintOptions Is Nothing Then
            ' Defaults used when the caller passes no options; the values map positionally to the
            ' clsPrintOptions constructor, and the report type is left unknown so the report type
            ' field prints a blank.
            m_objPrintOptions = New clsPrintOptions(True, True, False, _
            False, False, smReportType.smRTUnknown, False, _
            "", True, False, False, False, False, False, False, "", False, _
            False, False, True, "", False, 0, 0, False, 0, 0, 0, 0, 0, _
            False, False, modPublicMethods.ExportType.PDF, False, 0, _
            False, False, Nothing)
        End If

        ' Template for revision highlight text; GroupHeader2_Format replaces %2 with the latest
        ' revision code, %3 with its date and %4 with the section code.
        m_strRevisionText_Original = "(%1 - %4 revision %2 - %3)"

        m_colGroups = New Collection
        ' The first Collection is replaced straight away by the filtered groups collection.
        m_colGroups = GetGroupsCollection(objSpecification.GroupsXML, _
                                           m_colSectionsToPrint)

        Dim objXmlTextReader As XmlTextReader = Nothing
        Dim objSettings As XsltSettings
        If m_XSLDom Is Nothing Then
            Try
                objXmlTextReader = New XmlTextReader(objStream)
                m_XSLDom = New XslCompiledTransform

                ' XsltSettings(True, True) enables the XSLT document() function and embedded
                ' script in the stylesheet.
                objSettings = New XsltSettings(True, True)
                ' Passing Nothing as the resolver means the stylesheet cannot pull in external
                ' documents through imports or includes.
                m_XSLDom.Load(objXmlTextReader, objSettings, Nothing)
            Catch objErr As System.Exception
                m_XSLDom = Nothing
                MessageBox.Show("An error has occurred while trying initialise report" + vbNewLine _
                    + objErr.Message, GetProductName( _
                    MelreRix.modPublicValues.ProductType.BrabeRel_BIM), MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Finally
                If Not objXmlTextReader Is Nothing Then
                    objXmlTextReader.Close()
                End If
            End Try
        End If
        ' Closed here rather than in the Try block so the stream is released whether or not the
        ' transform needed loading.
        If Not objStream Is Nothing Then
            objStream.Close()
        End If


        m_colBookmarks = New Collection
        ' Hiding the group header and footer removes the group title pages; GroupHeader1_Format
        ' also sets NewPage to None in that case.
        If m_objPrintOptions.ShowGroupSeparator = False Then
            GroupHeader1.Visible = False
            GroupFooter1.Visible = False
        End If

        If m_objPrintOptions.ShowSectionSeparator = False Then
            GroupHeader2.Visible = False
            GroupFooter2.Visible = False
        End If
        m_colGroupSeparatorPages = New Collection
        m_colSectionSeparatorPages = New Collection
        With m_objPrintOptions
            ' Header and footer RTF is copied from the specification only if at least one header
            ' or footer option is on; otherwise the layout's own text is kept, and SetControlsSize
            ' and SetSummaryType then inspect whichever text is present.
            If .ShowHeaderAndFooterOnMainReport = True _
            OrElse .ShowHeaderAndFooterOnSeparatorPages = True _
            OrElse .ShowHeaderAndFooterOnTableOfContentsPage = True _
            OrElse .ShowHeaderAndFooterOnTitlePage = True Then
                SetHeaderFooterData()
            End If
        End With

        ' With section-specific numbering, both page number boxes restart counting at each
        ' GroupHeader4 group, which breaks once per section.
        If m_objPrintOptions.SectionSpecificPageNumbering Then
            txtPageNumber.SummaryRunning = SummaryRunning.Group
            txtPageNumber.SummaryGroup = "GroupHeader4"
            txtPageNumber2.SummaryRunning = SummaryRunning.Group
            txtPageNumber2.SummaryGroup = "GroupHeader4"
        End If

        ' Margins must be set before SetControlsSize, because it derives the unused paper width
        ' from them; SetStyles also runs SetSummaryType, which reads the header and footer RTF
        ' copied above.
        SetMargins()
        SetStyles()
        SetControlsSize()

        ' Resets per-run state so the first separator page and the highlight collection start
        ' fresh.
        m_bFirstSection = True
        m_bHideHeaderFooterOnCurrentPage = False
        m_colRevisedClauses = Nothing

    End Sub


#End Region

#Region " Report Events "

    ''' <summary>
    ''' The report is unbound, so the fields are created here and filled by FetchData; starting them
    ''' as empty strings keeps bound controls from showing stale or missing values before the first
    ''' record.
    ''' </summary>
    Private Sub arMainReport_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        Me.Fields.Add("GroupKey")
        Me.Fields.Add("GroupTitle")
        Me.Fields.Add("SectionKey")
        Me.Fields.Add("SectionTitle")
        Me.Fields.Add("SectionTitleLong")
        Me.Fields.Add("ClauseBody")
        Me.Fields.Add("ClauseNumber")

        Me.Fields("GroupKey").Value = ""
        Me.Fields("GroupTitle").Value = ""
        Me.Fields("SectionKey").Value = ""
        Me.Fields("SectionTitle").Value = ""
        Me.Fields("SectionTitleLong").Value = ""
        Me.Fields("ClauseBody").Value = ""
        Me.Fields("ClauseNumber").Value = ""

    End Sub

    ''' <summary>
    ''' Each call advances to the next section and exposes its group and section keys and titles to
    ''' the grouping sections; EOF is signalled once MoveToNextSection finds no further printable
    ''' section.
    ''' </summary>
    Private Sub arMainReport_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData

        Dim strGroupKey As String = ""

        eArgs.EOF = Not MoveToNextSection()

        If eArgs.EOF = False Then

            If Not m_objCurrentGroupItem Is Nothing Then
                Try
                    With m_objCurrentGroupItem
                        ' For keys longer than two characters ending in "A", the group key shows
                        ' just "A", with the A-group count appended from the second such group on;
                        ' other keys are shown in full. Example: key "XYZA" with m_intAGroupCount
                        ' 2 becomes "A(2)", while key "XYZB" stays "XYZB".
                        If .GroupKey <> "" Then
                            strGroupKey = .GroupKey
                            ' if its the project group P0001234.99 
                            ' then just get the second char P
                            ' if its eg 5A0001234.99 
                            ' then get the 5A

                            If .GroupKey.Length > 2 Then
                                strGroupKey = .GroupKey.Substring(.GroupKey.Length - 1)
                                If strGroupKey = "A" Then
                                    If m_intAGroupCount > 1 Then
                                        If strGroupKey = "A" Then
                                            strGroupKey = strGroupKey & "(" & m_intAGroupCount & ")"
                                        End If
                                    End If
                                Else
                                    strGroupKey = .GroupKey
                                End If
                            End If

                        End If
                    End With
                Catch Err As Exception
                    ' Any failure while shortening the key falls back to the key as stored.
                    strGroupKey = m_objCurrentGroupItem.GroupKey
                End Try

                Me.Fields("GroupKey").Value = strGroupKey
                Me.Fields("GroupTitle").Value = m_objCurrentGroupItem.GroupTitle
            End If

            If Not m_objCurrentSectionItem Is Nothing Then
                Try
                    With m_objCurrentSectionItem
                        ' The section code takes the group key shortened to "A" when it ends in
                        ' "A", without the count suffix. Example: group "XYZA" and section "10"
                        ' give SectionKey "A10" and SectionTitleLong "A10 " followed by the
                        ' section title.
                        If .GroupKey <> "" Then
                            strGroupKey = .GroupKey
                            If .GroupKey.Length > 2 Then
                                If .GroupKey.EndsWith("A") = True Then
                                    strGroupKey = .GroupKey.Substring(.GroupKey.Length - 1)
                                End If
                            End If
                        End If
                    End With
                Catch Err As Exception
                    strGroupKey = m_objCurrentSectionItem.GroupKey
                End Try
                Me.Fields("SectionKey").Value = strGroupKey & m_objCurrentSectionItem.SectionKey
                Me.Fields("SectionTitleLong").Value = strGroupKey & m_objCurrentSectionItem.SectionKey & " " & m_objCurrentSectionItem.SectionTitle
                Me.Fields("SectionTitle").Value = m_objCurrentSectionItem.SectionTitle
            End If
        Else
            ' End of data closes the progress display; ReportEnd raises the same event again.
            RaiseEvent ProgressBarClose()
        End If

    End Sub

    ''' <summary>
    ''' Advances through the sections of the current group and rolls over into the next group when
    ''' they run out, recursing so that groups with no sections are skipped. Returns False when
    ''' groups are exhausted or when MoveToNextGroup reaches a schedule group, which ends the data
    ''' for the main body.
    ''' </summary>
    Private Function MoveToNextSection() As Boolean

        If m_objCurrentGroupItem Is Nothing Then
            ' On the first call no group is current yet, so the first group is loaded and the
            ' section index starts at 0 before trying again.
            If MoveToNextGroup() Then
                m_nCurrentSectionIndex = 0
                Return MoveToNextSection()
            End If
            Return False
        End If

        m_nCurrentSectionIndex = m_nCurrentSectionIndex + 1
        ' Past the last section, the next group is loaded and its first section tried; AndAlso
        ' stops the recursion as soon as no group remains. Example: a group with 3 sections moves
        ' on when the index reaches 4.
        If m_nCurrentSectionIndex > m_colSections.Count Then
            m_nCurrentSectionIndex = 0
            Return MoveToNextGroup() AndAlso MoveToNextSection()
        End If

        m_objCurrentSectionItem = Nothing
        m_objCurrentSectionItem = CType(m_colSections(m_nCurrentSectionIndex), clsItemDetails)
        ' Progress is reported only once a section has actually been selected.
        RaiseEvent ProgressBarUpdate(m_objCurrentSectionItem.GroupKey, m_objCurrentSectionItem.SectionKey)
        Return True

    End Function

    ''' <summary>
    ''' Moves to the next group in m_colGroups, loads its sections filtered by the sections to
    ''' print, and counts groups whose key ends in "A". The group and its sections become current
    ''' even when it is a schedule group; in that case it returns False.
    ''' </summary>
    Private Function MoveToNextGroup() As Boolean

        If m_nCurrentGroupIndex >= m_colGroups.Count Then
            Return False
        End If

        m_nCurrentGroupIndex = m_nCurrentGroupIndex + 1
        m_objCurrentGroupItem = Nothing
        m_objCurrentGroupItem = CType(m_colGroups(m_nCurrentGroupIndex), clsItemDetails)

        ' The group's sections XML comes from the Specification object for the group key.
        Dim objGroup As SpecData2.Group = GetGroupObject(m_objSpecification, m_objCurrentGroupItem.GroupKey)
        Dim strSectionsXML As String = objGroup.SectionsXML
        m_colSections = Nothing
        m_colSections = New Collection
        m_colSections = GetSectionsCollection(strSectionsXML, m_colSectionsToPrint, m_objSpecification)

        ' Schedule groups are not printed in the body; the schedules appendix in the report footer
        ' covers them.
        If m_objCurrentGroupItem.IsSchedule Then
            Return False
        End If

        If Not m_objCurrentGroupItem Is Nothing Then
            With m_objCurrentGroupItem
                ' Here any key longer than one character counts, while the formatting code
                ' elsewhere shortens only keys longer than two characters.
                If .GroupKey.Length > 1 AndAlso .GroupKey.Substring(.GroupKey.Length - 1) = "A" Then
                    m_intAGroupCount = m_intAGroupCount + 1
                End If
            End With
        End If

        Return True

    End Function

    ''' <summary>
    ''' Forces a page break before each group title and records that page as a group separator;
    ''' before the first section has formatted, PageNumber - 1 is recorded instead, matching the
    ''' count that SetPageNumbers later compares against.
    ''' </summary>
    Private Sub GroupHeader1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader1.Format

        Dim nTOCPageCount As Integer = m_objPrintOptions.TOCPageCount

        If Not m_objPrintOptions Is Nothing Then
            If m_objPrintOptions.ShowGroupSeparator = True Then
                GroupHeader1.NewPage = NewPage.Before
                If m_bFirstSection Then
                    m_colGroupSeparatorPages.Add(PageNumber - 1)
                Else
                    m_colGroupSeparatorPages.Add(PageNumber)
                End If
            Else
                GroupHeader1.NewPage = NewPage.None
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets up the section separator page, then collects revision history and clause changes for
    ''' the current section and prepares the highlight list and text that GroupHeader3_Format passes
    ''' to arContent.
    ''' </summary>
    Private Sub GroupHeader2_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader2.Format

        If Not m_objPrintOptions Is Nothing Then
            If m_objPrintOptions.ShowSectionSeparator = True Then
                GroupHeader2.NewPage = NewPage.Before
                ' Only when no group separator precedes it does the first section separator use
                ' PageNumber - 1; otherwise the current page number is recorded.
                If m_objPrintOptions.ShowGroupSeparator = False AndAlso m_bFirstSection Then
                    m_colSectionSeparatorPages.Add(PageNumber - 1)
                Else
                    m_colSectionSeparatorPages.Add(PageNumber)
                End If
            Else
                GroupHeader2.NewPage = NewPage.None
            End If
        End If

        rptRevisionChanges.Visible = False

        Dim colClauseRevisionChanges As New Collection
        Dim colSectionRevisionSummary As New Collection
        Dim strRevisionTitle As String = ""

        m_strRevisionText = m_strRevisionText_Original

        ' Revision data is gathered if any of the three revision options is on; otherwise the
        ' highlight list and text are cleared and the revision title is hidden.
        If m_objPrintOptions.ShowSectionRevisionHistory Or m_objPrintOptions.ShowClauseChanges _
            Or m_objPrintOptions.ShowClauseRevisionHighlights Then
            GetClauseAmendmentsSummary(colClauseRevisionChanges, strRevisionTitle)
            GetSectionRevisionSummary(colSectionRevisionSummary)
            ' Highlights are kept only for sections with at least one revision; the last item of
            ' the summary is treated as the latest revision. Example: last revision code "C" on
            ' section "A10" turns the template into text with "A10 revision C" and that revision's
            ' formatted date.
            If m_objPrintOptions.ShowClauseRevisionHighlights And colSectionRevisionSummary.Count > 0 Then
                m_colRevisedClauses = colClauseRevisionChanges
                m_strRevisionText = m_strRevisionText.Replace("%2", CStr(colSectionRevisionSummary.Item(colSectionRevisionSummary.Count).RevisionCode))
                m_strRevisionText = m_strRevisionText.Replace("%3", CStr(colSectionRevisionSummary.Item(colSectionRevisionSummary.Count).RevisionDate))
                m_strRevisionText = m_strRevisionText.Replace("%4", m_objCurrentSectionItem.GroupKey & m_objCurrentSectionItem.SectionKey)
            Else
                m_colRevisedClauses = Nothing
                m_strRevisionText = ""
            End If
        Else
            m_strRevisionText = ""
            txtRevisionTitle.Visible = False
            m_colRevisedClauses = Nothing
        End If

        If strRevisionTitle <> "" Then
            txtRevisionTitle.Text = strRevisionTitle
        Else
            txtRevisionTitle.Text = ""
        End If

        rptRevisionHistory.Visible = False
        rptRevisionChanges.Visible = False

        ' The history subreport is shown only if the option is on and the section has revisions.
        If m_objPrintOptions.ShowSectionRevisionHistory AndAlso Not colSectionRevisionSummary Is Nothing _
            AndAlso colSectionRevisionSummary.Count > 0 Then
            rptRevisionHistory.Visible = True
            Dim objSectionRevisionSummary As New arSectionRevisionSummary(colSectionRevisionSummary, _
                                                                          m_objPrintOptions, _
                                                                          m_objSpecification.StyleSheet.SectionRevisionStyle)
            rptRevisionHistory.Report = objSectionRevisionSummary
        End If

        If m_objPrintOptions.ShowClauseChanges Then
            If Not colClauseRevisionChanges Is Nothing AndAlso colClauseRevisionChanges.Count > 0 Then
                rptRevisionChanges.Visible = True
                Dim objClauseAmendmentsSummary As arClauseAmendmentsSummary
                Dim strLastRevisionCode As String = ""
                ' The latest revision code is read from the summary's last item; an empty summary
                ' makes Item(0) throw, which leaves the code empty.
                Try
                    If Not colSectionRevisionSummary Is Nothing Then
                        strLastRevisionCode = CStr(colSectionRevisionSummary.Item(colSectionRevisionSummary.Count).RevisionCode)
                    End If
                Catch ex As Exception
                    strLastRevisionCode = ""
                End Try
                objClauseAmendmentsSummary = New arClauseAmendmentsSummary(colClauseRevisionChanges, _
                                                                           m_objPrintOptions, _
                                                                           m_objSpecification.StyleSheet.SectionRevisionStyle, _
                                                                           strLastRevisionCode)
                rptRevisionChanges.Report = objClauseAmendmentsSummary
            End If
            ' When there are no clause changes the subreport stays hidden and is given an empty
            ' report if none has been assigned yet.
            If rptRevisionChanges.Report Is Nothing Then
                rptRevisionChanges.Report = New ActiveReport
            End If
        End If

    End Sub

    ''' <summary>
    ''' Captures the current section for this page's header and footer, applies header and footer
    ''' visibility, widens the footer once for cash columns, and fills section and document fields
    ''' in the three header boxes.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format

        m_objHeaderFooterSectionItem = m_objCurrentSectionItem
        PageHeader.Visible = m_objPrintOptions.ShowHeaderAndFooterOnMainReport
        PageFooter.Visible = m_objPrintOptions.ShowHeaderAndFooterOnMainReport

        ' The footer grows by 0.2 inch and its three text boxes move down by the same amount to
        ' leave room under the cash columns; the guard flag makes this happen once per report.
        If m_objPrintOptions.ShowCashColumns AndAlso Not m_bCashColumnFooterSet Then
            m_bCashColumnFooterSet = True
            With PageFooter
                .Height = .Height + 0.2
            End With
            With rtfFooterLeft
                .Top = .Top + 0.2
            End With
            With rtfFooterCentre
                .Top = .Top + 0.2
            End With
            With rtfFooterRight
                .Top = .Top + 0.2
            End With
        End If

        ' Section fields are filled before document fields, each in all three boxes; page number
        ' fields are filled later, in PageHeader_BeforePrint.
        SetSectionHeaderFooterInfo(rtfHeaderLeft)
        SetSectionHeaderFooterInfo(rtfHeaderCentre)
        SetSectionHeaderFooterInfo(rtfHeaderRight)
        SetDocumentHeaderFooterInfo(rtfHeaderLeft)
        SetDocumentHeaderFooterInfo(rtfHeaderCentre)
        SetDocumentHeaderFooterInfo(rtfHeaderRight)
        rtfHeaderLeft.SelectionAlignment = TextAlignment.Left
        rtfHeaderCentre.SelectionAlignment = TextAlignment.Center
        rtfHeaderRight.SelectionAlignment = TextAlignment.Right

    End Sub

    ''' <summary>
    ''' Same field filling as the page header, using the section captured when the header formatted
    ''' on this page.
    ''' </summary>
    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format

        SetSectionHeaderFooterInfo(rtfFooterLeft)
        SetSectionHeaderFooterInfo(rtfFooterCentre)
        SetSectionHeaderFooterInfo(rtfFooterRight)
        SetDocumentHeaderFooterInfo(rtfFooterLeft)
        SetDocumentHeaderFooterInfo(rtfFooterCentre)
        SetDocumentHeaderFooterInfo(rtfFooterRight)
        rtfFooterLeft.SelectionAlignment = TextAlignment.Left
        rtfFooterCentre.SelectionAlignment = TextAlignment.Center
        rtfFooterRight.SelectionAlignment = TextAlignment.Right

    End Sub

    ''' <summary>
    ''' Runs before any body page is generated: inserts a provisional title page and table of
    ''' contents at the front so their page counts are stored in the print options before body page
    ''' numbers, separator checks and cash-column page indexes are computed.
    ''' </summary>
    Private Sub arMainReport_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportStart

        Dim nStartPageInsertIndex As Integer = 0

        ' The standard title page takes precedence; the custom title page is used only when the
        ' standard one is off.
        If m_objPrintOptions.ShowTitlePage = True Then
            Dim objTitlePage As arTitlePage
            objTitlePage = New arTitlePage(m_objSpecification, _
                                           m_colSectionsToPrint, _
                                           m_objPrintOptions)
            objTitlePage.Run()
            Me.Document.Pages.InsertRange(0, objTitlePage.Document.Pages)
            m_objPrintOptions.TitlePageCount = objTitlePage.Document.Pages.Count
            nStartPageInsertIndex = m_objPrintOptions.TitlePageCount
        ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then

            Dim objCustomTitlePage As arCustomTitlePage
            objCustomTitlePage = New arCustomTitlePage(m_objSpecification, _
                                           m_objPrintOptions)
            objCustomTitlePage.Run()
            Me.Document.Pages.InsertRange(0, objCustomTitlePage.Document.Pages)
            m_objPrintOptions.CustomTitlePageCount = objCustomTitlePage.Document.Pages.Count
            nStartPageInsertIndex = m_objPrintOptions.CustomTitlePageCount

        End If

        ' Reset so that a run without a table of contents adds no TOC pages to page numbers.
        m_objPrintOptions.TOCPageCount = 0
        ' The provisional TOC is built from the sections to print with start page 0, since real
        ' page numbers are not known yet; ReportEnd replaces it.
        If m_objPrintOptions.ShowTableOfContents = True Then
            Dim objTableOfContents As arTableOfContents
            Dim colTOCBookmarks As Collection
            Dim objClauseItemDetails As clsItemDetails
            Dim objSectionItemDetails As clsItemDetails
            Dim strLastGroupKey As String

            colTOCBookmarks = New Collection
            strLastGroupKey = ""
            For Each objSectionItemDetails In m_colSectionsToPrint
                ' A group entry is added whenever the group key changes from one section to the
                ' next, so this relies on sections being ordered by group; group entries appear
                ' only when section separators are on.
                If m_objPrintOptions.ShowSectionSeparator = True _
                    AndAlso strLastGroupKey <> objSectionItemDetails.GroupKey Then
                    objClauseItemDetails = New clsItemDetails
                    objClauseItemDetails.GroupKey = objSectionItemDetails.GroupKey
                    objClauseItemDetails.GroupTitle = objSectionItemDetails.GroupTitle
                    objClauseItemDetails.IsSchedule = objSectionItemDetails.IsSchedule
                    objClauseItemDetails.ItemType = clsItemDetails.ItemTypes.Group
                    colTOCBookmarks.Add(objClauseItemDetails)
                    objClauseItemDetails = Nothing
                End If
                objClauseItemDetails = New clsItemDetails
                objClauseItemDetails.SectionKey = objSectionItemDetails.SectionKey
                objClauseItemDetails.GroupKey = objSectionItemDetails.GroupKey
                objClauseItemDetails.SectionTitle = objSectionItemDetails.SectionTitle
                objClauseItemDetails.IsSchedule = objSectionItemDetails.IsSchedule
                objClauseItemDetails.ItemType = clsItemDetails.ItemTypes.Section
                colTOCBookmarks.Add(objClauseItemDetails)
                objClauseItemDetails = Nothing
                strLastGroupKey = objSectionItemDetails.GroupKey
            Next

            objTableOfContents = New arTableOfContents(m_objSpecification, _
                                                       colTOCBookmarks, _
                                                       m_objPrintOptions, _
                                                       0, _
                                                       m_colSchedulesToPrint)
            objTableOfContents.Run()
            ' Inserted after any title pages so the front matter reads title page, then contents.
            Me.Document.Pages.InsertRange(nStartPageInsertIndex, objTableOfContents.Document.Pages)
            m_objPrintOptions.TOCPageCount = objTableOfContents.Document.Pages.Count
            colTOCBookmarks = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Once a group title page has printed, builds the group part of the nested bookmark text with
    ''' the same "A" and "A(n)" shortening as FetchData, and records the group and its page number
    ''' for the final table of contents.
    ''' </summary>
    Private Sub GroupHeader1_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader1.AfterPrint

        Dim strGroupKey As String = ""

        If Not m_objCurrentGroupItem Is Nothing Then
            With m_objCurrentGroupItem
                If .GroupKey <> "" Then
                    strGroupKey = .GroupKey
                    If .GroupKey.Length > 2 AndAlso .GroupKey.EndsWith("A") Then
                        strGroupKey = .GroupKey.Substring(.GroupKey.Length - 1)
                        If m_intAGroupCount > 1 AndAlso strGroupKey = "A" Then
                            strGroupKey = strGroupKey & "(" & m_intAGroupCount & ")"
                        End If
                    End If
                End If
                m_strGroupHeader1BookmarkText = strGroupKey & " " & .GroupTitle
            End With
            m_objCurrentGroupItem.PageNumber = PageNumber
            m_colBookmarks.Add(m_objCurrentGroupItem)
        End If

    End Sub

    Private Sub GroupHeader3_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader3.AfterPrint

    End Sub

    ''' <summary>
    ''' Rebuilds the front matter once all bookmarks and the page total are known, then draws cash
    ''' columns and appends the tender summary; the order matters because cash-column page indexes
    ''' count the title and contents pages.
    ''' </summary>
    Private Sub arMainReport_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportEnd

        Dim strBookmarkText As String = ""

        Dim nStartPageOffset As Integer = m_objPrintOptions.StartPageOffset
        ' The final table of contents starts numbering after the start offset plus the provisional
        ' TOC page count. Example: offset 0 and a 2-page provisional TOC give a start page of 2.
        Dim nTOCStartPage As Integer = nStartPageOffset + m_objPrintOptions.TOCPageCount

        ' The page total is copied into the print options before the title page and TOC are
        ' rebuilt from those options.
        m_objPrintOptions.PageTotal = CInt(txtPageTotal.Text)

        'insert table of contents
        If m_objPrintOptions.ShowTableOfContents = True _
        AndAlso Not m_colBookmarks Is Nothing Then

            Dim objTableOfContents As arTableOfContents
            Dim nProvisionalTOCPageCount As Integer = m_objPrintOptions.TOCPageCount
            objTableOfContents = New arTableOfContents(m_objSpecification, _
                                                       m_colBookmarks, _
                                                       m_objPrintOptions, _
                                                       nTOCStartPage, _
                                                       m_colSchedulesToPrint)
            objTableOfContents.Run()
            Dim i As Integer
            Dim nFirstPageIndex As Integer
            Dim nLastPageIndex As Integer
            If m_objPrintOptions.ShowTitlePage = True Then
                nFirstPageIndex = m_objPrintOptions.TitlePageCount
                nLastPageIndex = m_objPrintOptions.TitlePageCount + nProvisionalTOCPageCount - 1
            ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
                nFirstPageIndex = m_objPrintOptions.CustomTitlePageCount
                nLastPageIndex = m_objPrintOptions.CustomTitlePageCount + nProvisionalTOCPageCount - 1
            Else
                nFirstPageIndex = 0
                nLastPageIndex = nProvisionalTOCPageCount - 1
            End If

            'Remove table of contents if one exists
            For i = nFirstPageIndex To nLastPageIndex
                Me.Document.Pages.RemoveAt(nFirstPageIndex)
            Next

            ' The new contents go back at the position the provisional ones occupied.
            If m_objPrintOptions.ShowTitlePage = True Then
                Me.Document.Pages.InsertRange(m_objPrintOptions.TitlePageCount, objTableOfContents.Document.Pages)
            ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
                Me.Document.Pages.InsertRange(m_objPrintOptions.CustomTitlePageCount, objTableOfContents.Document.Pages)
            Else
                Me.Document.Pages.InsertRange(0, objTableOfContents.Document.Pages)
            End If

        End If

        'insert title page
        If m_objPrintOptions.ShowTitlePage = True Then
            Dim objTitlePage As arTitlePage
            objTitlePage = New arTitlePage(m_objSpecification, _
                                           m_colSectionsToPrint, _
                                           m_objPrintOptions)
            objTitlePage.Run()
            Dim i As Integer
            For i = 0 To m_objPrintOptions.TitlePageCount - 1
                Me.Document.Pages.RemoveAt(0)
            Next
            Me.Document.Pages.InsertRange(0, objTitlePage.Document.Pages)


        ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
            Dim objCustomTitlePage As arCustomTitlePage
            objCustomTitlePage = New arCustomTitlePage(m_objSpecification, _
                                           m_objPrintOptions)
            objCustomTitlePage.Run()
            Dim i As Integer
            For i = 0 To m_objPrintOptions.CustomTitlePageCount - 1
                Me.Document.Pages.RemoveAt(0)
            Next
            Me.Document.Pages.InsertRange(0, objCustomTitlePage.Document.Pages)
        End If

        If (m_objPrintOptions.ShowTitlePage = True OrElse m_objPrintOptions.ShowCustomTitlePage = True) Then
            ' For a perspective preview with a title page, the last page is dropped when the final
            ' group loaded has no sections.
            If m_objPrintOptions.PreviewForPerspective Then
                If m_colSections Is Nothing OrElse m_colSections.Count = 0 Then
                    Me.Document.Pages.RemoveAt((Me.Document.Pages.Count) - 1)
                End If
            End If
        End If

        ' Drawn after the front matter is finalised because m_nCashColumnPages holds page numbers
        ' that already include the title and TOC pages.
        If m_objPrintOptions.ShowCashColumns Then
            DrawCashColumns()
        End If

        ' Include tender summary where printed
        If m_objPrintOptions.IncludeTenderSummary Then
            Dim objTenderSummary As arTenderSummary
            objTenderSummary = New arTenderSummary(m_objPrintOptions, m_objSpecification)
            objTenderSummary.Run()
            ' Appended after every other page.
            Me.Document.Pages.InsertRange(Me.Document.Pages.Count, objTenderSummary.Document.Pages)
        End If

        RaiseEvent ProgressBarClose()

    End Sub

    ''' <summary>
    ''' Draws the cash columns as rectangles on each page listed in m_nCashColumnPages, working in
    ''' inches: columns are laid right to left from the right edge of the print area, each titled
    ''' from the style sheet and crossed by a horizontal rule 0.5 inch above its bottom.
    ''' </summary>
    Private Sub DrawCashColumns()
        Dim objStyle As System.Drawing.FontStyle
        Dim nTotalPages As Integer
        Dim i As Integer
        Dim nPageIndex As Integer
        Dim nRedColorCode As Integer, nBlueColorCode As Integer, nGreenColorCode As Integer
        Dim arrTitles(3) As String
        Dim prtColPrinterNames As System.Drawing.Printing.PrinterSettings.StringCollection
        Dim nNextPageTop As Single, nPageFooterHeight As Single
        Dim nColumnTop As Single, nColumnWidth As Single
        Dim nPageHeaderHeight As Single, nRuleLeft As Single
        Dim nFontSize As Single, nColumnBottom As Single
        Dim nTextBoxLeft As Single, nTitleIndex As Integer


        nColumnWidth = m_objPrintOptions.CashColumnWidth
        ' Columns start 0.2 inch below the page header, matching the extra space reserved in the
        ' footer.
        nPageHeaderHeight = Me.PageSettings.Margins.Top + Me.PageHeader.Height + 0.2
        ' Left edge of the rightmost column. Example: print width 6.27, column width 0.8 and left
        ' margin 1 give 6.47.
        nRuleLeft = Me.PrintWidth - nColumnWidth + Me.PageSettings.Margins.Left

        prtColPrinterNames = System.Drawing.Printing.PrinterSettings.InstalledPrinters

        ' Despite its name this is the body height between header and footer. Example: paper
        ' 11.69, top and bottom margins 1, header 0.5 and footer 0.7 give 8.49.
        nPageFooterHeight = Me.PageSettings.PaperHeight - (Me.PageSettings.Margins.Bottom + _
                            Me.PageSettings.Margins.Top + Me.PageFooter.Height + Me.PageHeader.Height)


        'horz rule for cash column
        nColumnTop = nPageHeaderHeight + nPageFooterHeight - 0.5

        nColumnBottom = nRuleLeft + nColumnWidth

        nTotalPages = m_nCashColumnPages.Length - 1

        For nPageIndex = 0 To nTotalPages

            ' column heading is quoted from the spec
            ' specific pages

            Dim objPage As DataDynamics.ActiveReports.Document.Page
            Dim strFontName As String
            ' Stored page numbers are 1-based, so one is subtracted to index Document.Pages.
            objPage = Me.Document.Pages(m_nCashColumnPages(nPageIndex) - 1)
            ' The column colour comes from the cash column style and is set on the page before any
            ' drawing.
            GetColorCodeToRGB(m_objStyleSheet.CashColumnStyle.Color, nRedColorCode, nGreenColorCode, nBlueColorCode)
            objPage.ForeColor = System.Drawing.Color.FromArgb(nRedColorCode, nGreenColorCode, nBlueColorCode)
            For i = 0 To m_objPrintOptions.CashColumnCount - 1
                ' Column i sits i column widths left of the rightmost one. Example: with 3 columns
                ' of 0.8 and nRuleLeft 6.47, columns start at 6.47, 5.67 and 4.87.
                nTextBoxLeft = nRuleLeft - nColumnWidth * i
                objPage.DrawRect(nTextBoxLeft, nPageHeaderHeight, nColumnWidth, nPageFooterHeight)

                arrTitles(0) = m_objStyleSheet.CashColumnTitle1
                arrTitles(1) = m_objStyleSheet.CashColumnTitle2
                arrTitles(2) = m_objStyleSheet.CashColumnTitle3
                arrTitles(3) = m_objStyleSheet.CashColumnTitle4


                With m_objStyleSheet.CashColumnStyle
                    strFontName = .Font
                    objStyle = System.Drawing.FontStyle.Regular
                    ' The style's font size is divided by 20, treating it as twips at 20 per
                    ' point; 200 becomes 10 point.
                    nFontSize = CSng(m_objStyleSheet.CashColumnStyle.FontSize / 20)
                    If .Bold Then
                        ' FontStyle values are separate bit flags, so adding them combines them as
                        ' Or would.
                        objStyle = objStyle + System.Drawing.FontStyle.Bold
                    End If
                    If .Italic Then
                        objStyle = objStyle + System.Drawing.FontStyle.Italic
                    End If
                    If .Underline Then
                        objStyle = objStyle + System.Drawing.FontStyle.Underline
                    End If
                    If .Strikeout Then
                        objStyle = objStyle + System.Drawing.FontStyle.Strikeout
                    End If
                End With
                objPage.Font = New System.Drawing.Font(strFontName, nFontSize, objStyle)
                objPage.TextAlignment = TextAlignment.Left

                nTitleIndex = arrTitles(i).Length

                ' Titles are assigned in reverse so the leftmost column gets title 1. Example:
                ' with 3 columns, i = 0 (rightmost) gets title 3 and i = 2 (leftmost) gets title
                ' 1.
                objPage.DrawText(arrTitles(m_objPrintOptions.CashColumnCount - 1 - i), nTextBoxLeft + 0.05, nPageHeaderHeight, nColumnWidth - 0.05, nPageFooterHeight)
                'draw the line after the text on the page 
                objPage.DrawLine(nTextBoxLeft, nColumnTop, nRuleLeft + nColumnWidth, nColumnTop)

            Next

        Next

    End Sub

    Private WithEvents m_objARContent As arContent
    ''' <summary>
    ''' Builds the content subreport for the current section from its print XML, using the revision
    ''' highlight list and text prepared by GroupHeader2_Format for the same section.
    ''' </summary>
    Private Sub GroupHeader3_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader3.Format

        Dim colSectionClauseItemDetails As Collection
        Dim objARContent As arContent
        Dim objSectionStyle As CharFormat
        Dim strXML As String
        Dim objWorksection As SpecData2.Worksection

        ' From here on separator pages are recorded with the plain PageNumber.
        m_bFirstSection = False

        If m_objCurrentGroupItem Is Nothing Or m_objCurrentSectionItem Is Nothing Then Exit Sub
        objWorksection = GetSectionObject(m_objSpecification, _
           m_objCurrentGroupItem.GroupKey, m_objCurrentSectionItem.SectionKey)

        ' With revision highlights on, the third argument to GetPrintXML is forced to True;
        ' otherwise it follows PrintExcludedClauses.
        If m_objPrintOptions.ShowClauseRevisionHighlights Then
            strXML = objWorksection.GetPrintXML(m_objPrintOptions.PrintIncludedClauses, _
                                                m_objPrintOptions.PrintPendingClauses, _
                                                True, _
                                                m_objPrintOptions.ReportType)
        Else
            strXML = objWorksection.GetPrintXML(m_objPrintOptions.PrintIncludedClauses, _
                                                m_objPrintOptions.PrintPendingClauses, _
                                                m_objPrintOptions.PrintExcludedClauses, _
                                                m_objPrintOptions.ReportType)
        End If
        ' The worksection is unloaded after its XML is taken unless it is checked out.
        If objWorksection.IsCheckedOut = False Then
            objWorksection.Unload()
        End If
        colSectionClauseItemDetails = New Collection


        Dim strRevisionTitle As String = ""
        objWorksection = Nothing

        objSectionStyle = m_objSpecification.StyleSheet.ClauseNumber

        ' The shared compiled XSLT is handed to arContent rather than loaded again for each
        ' section.
        objARContent = New arContent(m_objPrintOptions, _
                                     strXML, _
                                     objSectionStyle, _
                                     m_XSLDom, _
                                     m_colRevisedClauses, _
                                     m_strRevisionText)
        rptContent.Visible = True
        rptContent.Report = objARContent
        objARContent = Nothing

    End Sub

    ''' <summary>
    ''' Appends one item per revision of the current section to the caller's collection, in the
    ''' order of the section's Revisions, holding code, title, label and a date with an English
    ''' ordinal suffix. Exceptions are swallowed, so a failure part way leaves the items gathered so
    ''' far.
    ''' </summary>
    Public Sub GetSectionRevisionSummary(ByRef colSectionRevisionSummary As Collection)


        Dim nRevisionCount As Integer = 0
        Dim objRevision As Revision
        Dim objSectionRevisionInfo As clsItemDetails
        Dim objWorksection As SpecData2.Worksection

        If Not m_objCurrentSectionItem Is Nothing Then
            objWorksection = GetSectionObject(m_objSpecification, _
               m_objCurrentSectionItem.GroupKey, m_objCurrentSectionItem.SectionKey)
            If objWorksection Is Nothing Then Exit Sub
            Try


                If objWorksection.Revisions.Count > 0 Then
                    For nRevisionCount = 1 To objWorksection.Revisions.Count
                        objRevision = objWorksection.Revisions.Item(nRevisionCount)
                        objSectionRevisionInfo = New clsItemDetails
                        With objSectionRevisionInfo
                            .RevisionCode = objRevision.Code
                            .RevisionTitle = objRevision.Title
                            .SectionRevisionPurpose = objRevision.Label
                            ' The suffix follows the day of the month: 1, 21 and 31 take "st", 2
                            ' and 22 take "nd", 3 and 23 take "rd", and the rest, including 11 to
                            ' 13, take "th". The backslashes make the suffix letters literal in
                            ' the format.
                            Select Case objRevision.DateTime.Day
                                Case 1, 21, 31
                                    .RevisionDate = Format(objRevision.DateTime, "d\s\t MMM yyyy")
                                Case 2, 22
                                    .RevisionDate = Format(objRevision.DateTime, "d\n\d MMM yyyy")
                                Case 3, 23
                                    .RevisionDate = Format(objRevision.DateTime, "d\r\d MMM yyyy")
                                Case Else
                                    .RevisionDate = Format(objRevision.DateTime, "d\t\h MMM yyyy")
                            End Select
                        End With
                        colSectionRevisionSummary.Add(objSectionRevisionInfo)
                        objSectionRevisionInfo = Nothing
                    Next
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub

    '=======================================================
    'Service   : get clause revision information
    '=======================================================
    Public Sub GetClauseAmendmentsSummary(ByRef colClauseRevisionChanges As Collection, _
                                          ByRef strRevisionTitle As String)

        Dim objClauseRevisionInfo As clsItemDetails
        Dim objRevision As Revision
        Dim objWorksection As SpecData2.Worksection

        If Not m_objCurrentSectionItem Is Nothing Then
            objWorksection = GetSectionObject(m_objSpecification, _
             m_objCurrentSectionItem.GroupKey, m_objCurrentSectionItem.SectionKey)

            If objWorksection Is Nothing Then Exit Sub

            Try

                If objWorksection.Revisions.Count > 0 Then
                    If objWorksection.Revisions.Count = 1 Then
                        objClauseRevisionInfo = New clsItemDetails

                        With objClauseRevisionInfo
                            ' A single revision has nothing to compare against, so this
                            ' explanatory row stands in for the change list; NOCHANGE marks it as
                            ' such.
                            .ClauseNumber = "This is the first revision stamp for this section. For all future revision stamps, details of all clauses amended at that revision will be included here."
                            .ClauseTitle = " "
                            .ClauseRevisionChange = "NOCHANGE"
                        End With
                        colClauseRevisionChanges.Add(objClauseRevisionInfo)
                        objClauseRevisionInfo = Nothing
                    Else
                        Dim objClauseNumberList As New SortedList(New ClauseNumberItemComparer)
                        ' The title uses the worksection's last revision code, while the clause
                        ' list below is read from the last item of Revisions.
                        strRevisionTitle = "Revision " & objWorksection.Revisions.LastRevisionCode

                        ' look at most recent revision info
                        objRevision = objWorksection.Revisions.Item(objWorksection.Revisions.Count)

                        'get current clauses and the deleted (because they have ceased to exist) from previous revisions
                        Dim objXmlRevisionDoc As New XmlDocument
                        objXmlRevisionDoc.LoadXml(objRevision.XML)

                        Dim objXmlChild As XmlElement
                        Dim strKey As String

                        For Each objXmlChild In objXmlRevisionDoc.DocumentElement.ChildNodes
                            If objXmlChild.Name = "Clause" Then
                                strKey = objXmlChild.GetAttribute("id")
                                ' SuggestUniqueKey adjusts repeated clause ids so SortedList.Add
                                ' does not throw on duplicates.
                                strKey = SuggestUniqueKey(objClauseNumberList, strKey)
                                objClauseNumberList.Add(strKey, objXmlChild)
                            End If
                        Next

                        Dim objClauseNode As XmlElement

                        For Each objClauseNode In objClauseNumberList.Values
                            objClauseRevisionInfo = New clsItemDetails
                            If Not objClauseNode Is Nothing Then
                                With objClauseRevisionInfo
                                    .SectionKey = objWorksection.Key
                                    .GroupKey = objWorksection.Group.Key
                                    .ClauseNumber = objClauseNode.GetAttribute("id")
                                    .ClauseTitle = objClauseNode.GetAttribute("title")
                                    ' Status attributes are converted with CInt and CBool; a
                                    ' missing or non-numeric value throws, and the surrounding
                                    ' Catch ends the loop with the changes gathered so far.
                                    .ClauseRevisionChange = GetRevisionType(CInt(objClauseNode.GetAttribute("previousStatus")), _
                                                                            CInt(objClauseNode.GetAttribute("status")), _
                                                                            CBool(objClauseNode.GetAttribute("userClause")))
                                End With
                                If objClauseRevisionInfo.ClauseRevisionChange <> "NO" Then
                                    colClauseRevisionChanges.Add(objClauseRevisionInfo)
                                End If
                            End If
                            objClauseRevisionInfo = Nothing
                        Next

                    End If
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Maps a clause's previous and current revision status to a change label. A deleted user
    ''' clause that is now absent gives "NO", which the caller drops; otherwise the clause counts as
    ''' "Added". For other clauses, deleted or absent now gives "Deleted", absent before gives
    ''' "Added", and any other pair, including two equal statuses, gives "Revised".
    ''' </summary>
    Private Function GetRevisionType(ByVal nPreviousStatus As Integer, _
                                     ByVal nCurrentStatus As Integer, _
                                     ByVal bUserClause As Boolean) As String
        If nPreviousStatus = RevisionStatus.msRSDeleted And bUserClause Then
            If nCurrentStatus = RevisionStatus.msRSAbsent Then
                Return "NO"
            Else
                Return "Added"
            End If

        Else
            If nCurrentStatus = RevisionStatus.msRSDeleted Or nCurrentStatus = RevisionStatus.msRSAbsent Then
                Return "Deleted"
            ElseIf nPreviousStatus = RevisionStatus.msRSAbsent Then
                Return "Added"
            Else
                Return "Revised"
            End If
        End If
    End Function

    ''' <summary>
    ''' Sections start on a new page if either option asks for it; section separators need the break
    ''' so the content follows the separator page.
    ''' </summary>
    Private Sub GroupHeader4_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader4.Format

        If Not m_objPrintOptions Is Nothing Then
            If m_objPrintOptions.StartSectionsOnNewPage = True _
               Or m_objPrintOptions.ShowSectionSeparator = True Then
                GroupHeader4.NewPage = NewPage.Before
            Else
                GroupHeader4.NewPage = NewPage.None
            End If
        End If

    End Sub

    ''' <summary>
    ''' Linear search of the recorded group separator pages; with group separators on, page 0 also
    ''' counts as a group page.
    ''' </summary>
    Private Function IsGroupPageSeparator(ByVal nPageNumber As Integer) As Boolean

        ' return true if this is a master group title page
        Dim bIsMasterGroupPage As Boolean = False

        Dim nMasterGroupPageNumber As Integer
        If Not m_colGroupSeparatorPages Is Nothing Then
            For Each nMasterGroupPageNumber In m_colGroupSeparatorPages
                If nMasterGroupPageNumber = nPageNumber Then
                    bIsMasterGroupPage = True
                    Exit For
                End If
            Next
        End If

        ' also return true if showgroupseperator is true and this is the first page

        If bIsMasterGroupPage = False Then
            If m_objPrintOptions.ShowGroupSeparator = True Then
                If nPageNumber = 0 Then
                    bIsMasterGroupPage = True
                End If
            End If
        End If

        Return bIsMasterGroupPage

    End Function

    ''' <summary>
    ''' Linear search of the recorded section separator pages, with no special case for page 0.
    ''' </summary>
    Private Function IsSectionPageSeparator(ByVal nPageNumber As Integer) As Boolean

        ' return true if this is a master section title page
        Dim bIsMasterSectionPage As Boolean = False

        Dim nMasterSectionPageNumber As Integer
        If Not m_colSectionSeparatorPages Is Nothing Then
            For Each nMasterSectionPageNumber In m_colSectionSeparatorPages
                If nMasterSectionPageNumber = nPageNumber Then
                    bIsMasterSectionPage = True
                    Exit For
                End If
            Next
        End If

        Return bIsMasterSectionPage

    End Function

    ''' <summary>
    ''' True if the page is in either separator list; unlike IsGroupPageSeparator it does not treat
    ''' page 0 specially.
    ''' </summary>
    Private Function IsPageSeparator(ByVal nPageNumber As Integer) As Boolean

        Dim bIsPageSeparator As Boolean = False

        Dim nMasterGroupNumber As Integer
        If Not m_colGroupSeparatorPages Is Nothing Then
            For Each nMasterGroupNumber In m_colGroupSeparatorPages
                If nMasterGroupNumber = nPageNumber Then
                    bIsPageSeparator = True
                    Exit For
                End If
            Next
        End If

        If bIsPageSeparator = False Then
            Dim nMasterSectionNumber As Integer
            If Not m_colSectionSeparatorPages Is Nothing Then
                For Each nMasterSectionNumber In m_colSectionSeparatorPages
                    If nMasterSectionNumber = nPageNumber Then
                        bIsPageSeparator = True
                        Exit For
                    End If
                Next
            End If
        End If

        Return bIsPageSeparator

    End Function

    ''' <summary>
    ''' Fills the section fields from the section captured in PageHeader_Format, or blanks them with
    ''' a space on group separator pages; if no section has been captured yet the box is left
    ''' unchanged. The section code uses the same "A" shortening as FetchData.
    ''' </summary>
    Private Sub SetSectionHeaderFooterInfo(ByVal rtfTextBox As RichTextBox)

        Dim strGroupKey As String
        strGroupKey = ""

        If Not m_objHeaderFooterSectionItem Is Nothing Then

            If IsGroupPageSeparator(Me.PageNumber - 1) = False Then
                With m_objHeaderFooterSectionItem
                    If .GroupKey <> "" Then
                        strGroupKey = .GroupKey
                        If .GroupKey.Length > 2 Then
                            If .GroupKey.EndsWith("A") = True Then
                                strGroupKey = .GroupKey.Substring(.GroupKey.Length - 1)
                            End If
                        End If
                    End If
                End With

                rtfTextBox.ReplaceField("SectionCode", strGroupKey & m_objHeaderFooterSectionItem.SectionKey)
                rtfTextBox.ReplaceField("SectionTitle", m_objHeaderFooterSectionItem.SectionTitle)
                rtfTextBox.ReplaceField("SectionStatus", m_objHeaderFooterSectionItem.SectionStatus)
                rtfTextBox.ReplaceField("SectRevDate", m_objHeaderFooterSectionItem.LastRevisionDated)
                rtfTextBox.ReplaceField("SectRevNumber", m_objHeaderFooterSectionItem.LastRevisionCode)
                rtfTextBox.ReplaceField("SectRevPurpose", m_objHeaderFooterSectionItem.SectionRevisionPurpose)
            Else
                rtfTextBox.ReplaceField("SectionCode", " ")
                rtfTextBox.ReplaceField("SectionTitle", " ")
                rtfTextBox.ReplaceField("SectionStatus", " ")
                rtfTextBox.ReplaceField("SectRevDate", " ")
                rtfTextBox.ReplaceField("SectRevNumber", " ")
                rtfTextBox.ReplaceField("SectRevPurpose", " ")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills document fields; Date and Time take the moment the page is formatted, so they can
    ''' differ between pages of a long run.
    ''' </summary>
    Private Sub SetDocumentHeaderFooterInfo(ByVal rtfTextBox As RichTextBox)

        If Not m_objPrintOptions Is Nothing Then
            rtfTextBox.ReplaceField("Project", m_objPrintOptions.DocumentTitle)
            rtfTextBox.ReplaceField("Date", Format(Now(), "d MMM yyyy"))
            rtfTextBox.ReplaceField("Time", Format(Now(), "h:mmtt"))
            SetReportTypeHeaderFooter(rtfTextBox)
            rtfTextBox.ReplaceField("DocumentSubtitle", m_objPrintOptions.DocumentSubtitle)
        End If

    End Sub

    ''' <summary>
    ''' Maps the report type to its label; unknown and unlisted types print a single space.
    ''' </summary>
    Private Sub SetReportTypeHeaderFooter(ByVal rtfTextBox As RichTextBox)

        Dim strReportType As String
        strReportType = " "
        If Not m_objPrintOptions Is Nothing Then
            Select Case m_objPrintOptions.ReportType
                Case smReportType.smRTUnknown
                    strReportType = " "
                Case smReportType.smRTContractAdminAction
                    strReportType = "Contract Administrator's Action Report"
                Case smReportType.smRTContractorAction
                    strReportType = "Main Contractor's Actions Report"
                Case smReportType.smRTMaintenanceLog
                    strReportType = "Maintenance Log"
                Case smReportType.smRTManufacturersProduct
                    strReportType = "Manufacturer's Product Report"
                Case smReportType.smRTHealthAndSafety
                    strReportType = "Health and Safety considerations"
                Case Else
            End Select
        End If

        rtfTextBox.ReplaceField("ReportType", strReportType)

    End Sub

    'copy the header and footer data from the specification
    Private Sub SetHeaderFooterData()

        ' Copies the six RTF blocks from the specification's page layout.
        If Not m_objSpecification Is Nothing Then
            With m_objSpecification.PageLayout
                rtfHeaderLeft.RTF = .HeaderLeft
                rtfHeaderCentre.RTF = .HeaderCentre
                rtfHeaderRight.RTF = .HeaderRight
                rtfFooterLeft.RTF = .FooterLeft
                rtfFooterCentre.RTF = .FooterCentre
                rtfFooterRight.RTF = .FooterRight
            End With
        End If

    End Sub

    Private Sub SetMargins()

        ' Print options hold margins in a unit divided by TWIPS_TOINCHES to reach the inches the
        ' report uses.
        With Me.PageSettings.Margins
            .Top = m_objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Bottom = m_objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With

    End Sub

    ''' <summary>
    ''' Widens the print area to use all paper not taken by margins, stretches the content and title
    ''' controls to match, splits headers and footers into thirds and merges empty boxes into their
    ''' neighbours, then narrows the content for cash columns and applies the separator line
    ''' settings.
    ''' </summary>
    Private Sub SetControlsSize()

        'set the control width. This depends on the size of the paper

        Dim nControlIndex As Integer
        Dim nCashColumnCount As Integer
        Dim nCashColumnWidth As Single
        Dim nUnprintableWidth As Single

        With Me.PageSettings
            ' Paper not covered by margins or the current print width. Example: paper 8.27,
            ' margins 1 and 1 and print width 5.5 leave 0.77, so the print width becomes 6.27 and
            ' the options record CInt(6.27) = 6.
            nUnprintableWidth = .PaperWidth - (.Margins.Right + .Margins.Left + Me.PrintWidth)

            ' If there is no spare width, none of the header, footer or content widths below are
            ' changed.
            If nUnprintableWidth > 0 Then

                Me.PrintWidth = Me.PrintWidth + nUnprintableWidth
                m_objPrintOptions.PrintWidth = CInt(Me.PrintWidth)

                rptRevisionChanges.Width = Me.PrintWidth 'revision changes
                rptRevisionHistory.Width = Me.PrintWidth 'revision history
                rptContent.Width = Me.PrintWidth  'content
                txtGroupKey.Width = txtGroupKey.Width + nUnprintableWidth
                txtGroupTitle.Width = txtGroupTitle.Width + nUnprintableWidth

                txtSectionKey.Width = txtSectionKey.Width + nUnprintableWidth
                txtSectionTitle.Width = txtSectionTitle.Width + nUnprintableWidth
                txtRevisionTitle.Width = txtRevisionTitle.Width + nUnprintableWidth

                rtfHeaderLeft.Width = Me.PrintWidth / 3
                rtfHeaderCentre.Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
                rtfHeaderCentre.Width = Me.PrintWidth / 3
                rtfHeaderRight.Left = rtfHeaderCentre.Left + rtfHeaderCentre.Width
                rtfHeaderRight.Width = Me.PrintWidth / 3

                rtfFooterLeft.Width = Me.PrintWidth / 3
                rtfFooterCentre.Left = rtfFooterLeft.Left + rtfFooterLeft.Width
                rtfFooterCentre.Width = Me.PrintWidth / 3
                rtfFooterRight.Left = rtfFooterCentre.Left + rtfFooterCentre.Width
                rtfFooterRight.Width = Me.PrintWidth / 3

                ' An empty RTF box reports a lone carriage return as its text; the lone non-empty
                ' box then spans the full width, and when only left and right have text each takes
                ' half while the centre is hidden. Any other mix keeps three thirds.
                If rtfHeaderLeft.Text = vbCr Then
                    If rtfHeaderCentre.Text = vbCr Then
                        If rtfHeaderRight.Text = vbCr Then
                            ' nothing
                        Else
                            rtfHeaderRight.Left = rtfHeaderLeft.Left
                            rtfHeaderRight.Width = Me.PrintWidth
                            rtfHeaderLeft.Visible = False
                            rtfHeaderCentre.Visible = False
                        End If
                    Else
                        If rtfHeaderRight.Text = vbCr Then
                            rtfHeaderCentre.Left = rtfHeaderLeft.Left
                            rtfHeaderCentre.Width = Me.PrintWidth
                            rtfHeaderLeft.Visible = False
                            rtfHeaderRight.Visible = False
                        End If
                    End If
                ElseIf rtfHeaderCentre.Text = vbCr Then
                    If rtfHeaderRight.Text = vbCr Then
                        rtfHeaderLeft.Width = Me.PrintWidth
                        rtfHeaderCentre.Visible = False
                        rtfHeaderRight.Visible = False

                    Else
                        rtfHeaderLeft.Width = Me.PrintWidth / 2
                        rtfHeaderRight.Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
                        rtfHeaderRight.Width = Me.PrintWidth / 2
                        rtfHeaderCentre.Visible = False

                    End If
                End If

                If rtfFooterLeft.Text = vbCr Then
                    If rtfFooterCentre.Text = vbCr Then
                        If rtfFooterRight.Text = vbCr Then
                            ' nothing
                        Else
                            rtfFooterRight.Left = rtfFooterLeft.Left
                            rtfFooterRight.Width = Me.PrintWidth
                            rtfFooterLeft.Visible = False
                            rtfFooterCentre.Visible = False
                        End If
                    Else
                        If rtfFooterRight.Text = vbCr Then
                            rtfFooterCentre.Left = rtfFooterLeft.Left
                            rtfFooterCentre.Width = Me.PrintWidth
                            rtfFooterLeft.Visible = False
                            rtfFooterRight.Visible = False
                        End If
                    End If
                ElseIf rtfFooterCentre.Text = vbCr Then
                    If rtfFooterRight.Text = vbCr Then
                        rtfFooterLeft.Width = Me.PrintWidth
                        rtfFooterCentre.Visible = False
                        rtfFooterRight.Visible = False
                    Else
                        rtfFooterLeft.Width = Me.PrintWidth / 2
                        rtfFooterRight.Left = rtfFooterLeft.Left + rtfFooterLeft.Width
                        rtfFooterRight.Width = Me.PrintWidth / 2
                        rtfFooterCentre.Visible = False
                    End If
                End If
            End If
        End With

        ' The content subreport and second section title lose one column width per cash column,
        ' and the content loses another 0.1 inch. Example: 2 columns of 0.8 on a 6.27 width leave
        ' content at 4.57.
        If m_objPrintOptions.CashColumnCount > 0 Then
            nCashColumnCount = m_objPrintOptions.CashColumnCount - 1
            nCashColumnWidth = m_objPrintOptions.CashColumnWidth
            ' moved this out the with block because it upset the rptContent reference in for loop
            For nControlIndex = 0 To nCashColumnCount
                rptContent.Width = rptContent.Width - nCashColumnWidth
                txtSectionTitle2.Width = txtSectionTitle2.Width - nCashColumnWidth
            Next
            rptContent.Width = CSng(rptContent.Width - 0.1)
        End If

        ' Separator lines span the full print width from the left edge of the header or footer.
        If m_objStyleSheet.ShowHeaderSeparatorLine = True Then
            lnHeader.Left = rtfHeaderLeft.Left
            lnHeader.Width = Me.PrintWidth
            lnHeader.Visible = True
        Else
            lnHeader.Visible = False
        End If

        If m_objStyleSheet.ShowFooterSeparatorLine = True Then
            lnFooter.Left = rtfFooterLeft.Left
            lnFooter.Width = Me.PrintWidth
            lnFooter.Visible = True
        Else
            lnFooter.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Copies font, size, style flags and colour from the specification's formats into the four
    ''' named report styles, then limits the indent option and sets up page total summaries.
    ''' </summary>
    Private Sub SetStyles()

        Dim nBlueColorCode As Integer
        Dim nGreenColorCode As Integer
        Dim nRedColorCode As Integer
        Dim nStyleSheetIndex As Integer
        Dim objCharFormat As CharFormat = Nothing
        Dim strStyleName As String = ""

        For nStyleSheetIndex = 0 To StyleSheet.Count - 1
            With m_objStyleSheet
                If StyleSheet(nStyleSheetIndex).Name = "GroupKey" Then
                    strStyleName = "GroupKey"
                    objCharFormat = .GroupCode
                ElseIf StyleSheet(nStyleSheetIndex).Name = "GroupTitle" Then
                    strStyleName = "GroupTitle"
                    objCharFormat = .GroupTitle
                ElseIf StyleSheet(nStyleSheetIndex).Name = "SectionTitle" Then
                    strStyleName = "SectionTitle"
                    objCharFormat = .WorksectionTitle
                ElseIf StyleSheet(nStyleSheetIndex).Name = "SectionHeading" Then
                    strStyleName = "SectionHeading"
                    objCharFormat = .WorksectionHeading
                End If
            End With

            If strStyleName <> "" AndAlso Not objCharFormat Is Nothing Then
                With StyleSheet(strStyleName)
                    .FontName = objCharFormat.Font
                    ' Font sizes are divided by 20 as in DrawCashColumns; 240 becomes 12 point.
                    .FontSize = CSng(objCharFormat.FontSize / 20)
                    .FontBold = objCharFormat.Bold
                    .FontItalic = objCharFormat.Italic
                    .FontStrikeThrough = objCharFormat.Strikeout
                    .FontUnderline = objCharFormat.Underline
                    GetColorCodeToRGB(objCharFormat.Color, nRedColorCode, nGreenColorCode, nBlueColorCode)
                    .ForeColor = System.Drawing.Color.FromArgb(nRedColorCode, nGreenColorCode, nBlueColorCode)
                End With
            End If
        Next
        ' Indent values above 1400 are reset to 0.
        If m_objPrintOptions.Indent > 1400 Then
            m_objPrintOptions.Indent = 0
        End If

        'set the summary type
        SetSummaryType()

    End Sub


    ''' <summary>
    ''' Turns off the page total summaries when no header or footer RTF contains a page total or
    ''' page X of Y field, so those totals are not computed; the search stops at the first box that
    ''' has one, and empty boxes are skipped.
    ''' </summary>
    Private Sub SetSummaryType()

        Dim nCount As Integer
        Dim bPageTotalFound As Boolean
        Dim strControls() As RichTextBox

        ReDim strControls(5)
        strControls(0) = rtfHeaderLeft
        strControls(1) = rtfHeaderCentre
        strControls(2) = rtfHeaderRight
        strControls(3) = rtfFooterLeft
        strControls(4) = rtfFooterCentre
        strControls(5) = rtfFooterRight

        'if the pagetotal is not called we do not need to run the summary
        For nCount = 0 To UBound(strControls)
            If strControls(nCount).RTF <> "" Then
                If strControls(nCount).Find("[!PageTotal]") <> -1 _
                    Or strControls(nCount).Find("[!PageXofY]") <> -1 Then
                    bPageTotalFound = True
                    Exit For
                Else
                    bPageTotalFound = False
                End If
            End If
        Next

        If Not bPageTotalFound Then
            ' This stops the page count(s) from being to the TOC's page number(s)
            txtPageTotal.SummaryType = SummaryType.None
            txtPageTotal2.SummaryType = SummaryType.None
            txtPageTotalForSection.SummaryType = SummaryType.None
            txtPageTotalForSection2.SummaryType = SummaryType.None


        End If

    End Sub

    ''' <summary>
    ''' Computes this page's numbering strings, then either blanks the header for a separator page
    ''' or fills its page number fields; errors in the numbering are ignored so the header still
    ''' prints.
    ''' </summary>
    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint

        Try
            SetPageNumbers()
        Catch ex As Exception

        End Try
        If m_bHideHeaderFooterOnCurrentPage Then
            rtfHeaderLeft.Text = "    "
            rtfHeaderCentre.Text = "    "
            rtfHeaderRight.Text = "    "
            ' White keeps the separator line invisible on hidden pages; the next visible page sets
            ' it back to black.
            lnHeader.LineColor = System.Drawing.Color.White
        Else
            SetPageNumberingHeaderFooterInfo(rtfHeaderLeft)
            SetPageNumberingHeaderFooterInfo(rtfHeaderCentre)
            SetPageNumberingHeaderFooterInfo(rtfHeaderRight)
            lnHeader.LineColor = System.Drawing.Color.Black
        End If

    End Sub

    Private m_strPageNumber As String
    Private m_strPageTotal As String
    Private m_strPageXofY As String
    ''' <summary>
    ''' Works out whether the current page is a separator and builds the page number, page total and
    ''' "Page X of Y" strings for the page number fields. The rendered page count less the
    ''' front-matter pages is what the recorded separator page numbers are compared with.
    ''' </summary>
    Private Sub SetPageNumbers()


        Dim strPageXofY As String
        Dim nTotalPages As Integer = Me.Document.Pages.Count

        nTotalPages = nTotalPages - m_objPrintOptions.TOCPageCount
        nTotalPages = nTotalPages - m_objPrintOptions.TitlePageCount
        nTotalPages = nTotalPages - m_objPrintOptions.CustomTitlePageCount

        If (Not m_objPrintOptions.ShowHeaderAndFooterOnSeparatorPages) Then
            If (IsGroupPageSeparator(nTotalPages)) OrElse _
                        (IsSectionPageSeparator(nTotalPages)) Then
                m_bHideHeaderFooterOnCurrentPage = True
            Else
                m_bHideHeaderFooterOnCurrentPage = False
            End If
        Else
            m_bHideHeaderFooterOnCurrentPage = False
        End If

        ' With section-specific numbering, separator pages get blank page strings and keep the
        ' previous total.
        If IsPageSeparator(nTotalPages) AndAlso m_objPrintOptions.SectionSpecificPageNumbering Then
            m_strPageNumber = " "
            m_strPageTotal = " "
            m_strPageXofY = " "
            Exit Sub
        Else
            ' Document-wide numbering counts the title and contents pages before the body.
            ' Example: body page 3 with offset 0, 1 title page and 2 TOC pages prints as 6.
            txtPageNumber.Value = txtPageNumber.Value + m_objPrintOptions.StartPageOffset
            If Not m_objPrintOptions.SectionSpecificPageNumbering Then
                If m_objPrintOptions.ShowTitlePage = True Then
                    txtPageNumber.Value = txtPageNumber.Value + m_objPrintOptions.TitlePageCount
                ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
                    txtPageNumber.Value = txtPageNumber.Value + m_objPrintOptions.CustomTitlePageCount
                End If
                txtPageNumber.Value = txtPageNumber.Value + m_objPrintOptions.TOCPageCount
            End If
            m_strPageNumber = txtPageNumber.Value
        End If

        If m_objPrintOptions.ShowTitlePage = True Then
            ' The total adds the same front-matter pages. Example: 40 body pages with 1 title page
            ' and 2 TOC pages give 43.
            txtPageTotal.Value = txtPageTotal.Value + m_objPrintOptions.TitlePageCount + m_objPrintOptions.TOCPageCount
        ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
            txtPageTotal.Value = txtPageTotal.Value + m_objPrintOptions.CustomTitlePageCount + m_objPrintOptions.TOCPageCount
        Else
            txtPageTotal.Value = txtPageTotal.Value + m_objPrintOptions.TOCPageCount
        End If

        m_strPageTotal = txtPageTotal.Value
        txtPageTotalForSection.Value = txtPageTotalForSection.Value + m_objPrintOptions.StartPageOffset

        ' Section-specific numbering shows the section's own page count, shifted by the start
        ' offset, as the "of" value.
        If m_objPrintOptions.SectionSpecificPageNumbering Then
            strPageXofY = "Page " & txtPageNumber.Value & _
            "  of  " & txtPageTotalForSection.Value
        Else
            strPageXofY = "Page " & txtPageNumber.Value & _
                      "  of  " & m_strPageTotal
        End If

        m_strPageXofY = strPageXofY

    End Sub


    ''' <summary>
    ''' Page fields are replaced with the strings last built by SetPageNumbers; a box without those
    ''' fields causes no error because failures are ignored.
    ''' </summary>
    Private Sub SetPageNumberingHeaderFooterInfo(ByVal rtfTextBox As RichTextBox)

        Try
            rtfTextBox.ReplaceField("PageNo", m_strPageNumber)
            rtfTextBox.ReplaceField("PageTotal", m_strPageTotal)
            rtfTextBox.ReplaceField("PageXofY", m_strPageXofY)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Follows the hide decision made in the page header's BeforePrint for the same page.
    ''' </summary>
    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint

        If m_bHideHeaderFooterOnCurrentPage Then
            rtfFooterLeft.Text = "    "
            rtfFooterCentre.Text = "    "
            rtfFooterRight.Text = "    "
            lnFooter.LineColor = System.Drawing.Color.White
        Else
            SetPageNumberingHeaderFooterInfo(rtfFooterLeft)
            SetPageNumberingHeaderFooterInfo(rtfFooterCentre)
            SetPageNumberingHeaderFooterInfo(rtfFooterRight)
            lnFooter.LineColor = System.Drawing.Color.Black

        End If
        rtfCashColumnTitleAlignFixer.Text = "    "
    End Sub

    ''' <summary>
    ''' Records the page where the section's content starts, counted through the title and TOC pages
    ''' so it matches positions in Document.Pages at ReportEnd. Example: PageNumber 5, 1 title page
    ''' and 2 TOC pages give 8.
    ''' </summary>
    Private Sub GroupHeader3_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader3.BeforePrint
        If m_objPrintOptions.ShowTitlePage = True Then
            m_nCashColumnPageStart = PageNumber + m_objPrintOptions.TitlePageCount
        ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
            m_nCashColumnPageStart = PageNumber + m_objPrintOptions.CustomTitlePageCount
        Else
            m_nCashColumnPageStart = PageNumber
        End If
        m_nCashColumnPageStart = m_nCashColumnPageStart + m_objPrintOptions.TOCPageCount
    End Sub

    ''' <summary>
    ''' Records the section's last page the same way and appends every page from start to end
    ''' inclusive to the cash column list, growing the array one slot at a time. Example: start 8
    ''' and end 10 add 8, 9 and 10.
    ''' </summary>
    Private Sub GroupFooter3_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupFooter3.BeforePrint
        If m_objPrintOptions.ShowTitlePage = True Then
            m_nCashColumnPageEnd = PageNumber + m_objPrintOptions.TitlePageCount
        ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
            m_nCashColumnPageEnd = PageNumber + m_objPrintOptions.CustomTitlePageCount
        Else
            m_nCashColumnPageEnd = PageNumber
        End If
        m_nCashColumnPageEnd = m_nCashColumnPageEnd + m_objPrintOptions.TOCPageCount

        Dim nPageIndex As Integer
        For nPageIndex = 0 To m_nCashColumnPageEnd - m_nCashColumnPageStart
            ReDim Preserve m_nCashColumnPages(m_nCashColumnIndex)
            If m_objPrintOptions.ShowTitlePage = True Then
                m_nCashColumnPages(m_nCashColumnIndex) = m_nCashColumnPageStart + nPageIndex
            ElseIf m_objPrintOptions.ShowCustomTitlePage = True Then
                m_nCashColumnPages(m_nCashColumnIndex) = m_nCashColumnPageStart + nPageIndex
            Else
                m_nCashColumnPages(m_nCashColumnIndex) = m_nCashColumnPageStart + nPageIndex
            End If
            m_nCashColumnIndex = m_nCashColumnIndex + 1
        Next
    End Sub

    ''' <summary>
    ''' Adds the section's navigation bookmark under its group, and for the final table of contents
    ''' records the page on which the section header printed.
    ''' </summary>
    Private Sub GroupHeader4_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader4.AfterPrint
        Dim strGroupKey As String
        strGroupKey = ""

        ' With group separators off the group title page never prints, so the group part of the
        ' bookmark is built here from the unshortened key and title.
        If m_objPrintOptions.ShowGroupSeparator = False Then
            If Not m_objCurrentGroupItem Is Nothing Then
                With m_objCurrentGroupItem
                    If m_strGroupHeader1BookmarkText <> .GroupKey & " " & .GroupTitle Then
                        m_strGroupHeader1BookmarkText = .GroupKey & " " & .GroupTitle
                    End If
                End With
            End If
        End If

        If Not m_objCurrentSectionItem Is Nothing Then
            With m_objCurrentSectionItem
                If .GroupKey <> "" Then
                    strGroupKey = .GroupKey
                    If .GroupKey.Length > 2 Then
                        If .GroupKey.EndsWith("A") = True Then
                            strGroupKey = .GroupKey.Substring(.GroupKey.Length - 1)
                        End If
                    End If
                End If
                ' The backslash separates the parent and child levels of an ActiveReports
                ' bookmark, nesting each section under its group; perspective previews also get a
                ' flat top-level bookmark.
                GroupHeader4.AddBookmark(m_strGroupHeader1BookmarkText & "\ " & strGroupKey & .SectionKey & " " & .SectionTitle)
                If m_objPrintOptions.PreviewForPerspective Then
                    GroupHeader4.AddBookmark(strGroupKey & .SectionKey & " " & .SectionTitle)
                End If
            End With
            m_objCurrentSectionItem.PageNumber = PageNumber
            m_colBookmarks.Add(m_objCurrentSectionItem)
        End If

    End Sub

    ''' <summary>
    ''' Schedules go into an appendix subreport on a fresh page after the body; otherwise the
    ''' appendix control is hidden.
    ''' </summary>
    Private Sub ReportFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportFooter.Format

        If m_objPrintOptions.ShowSchedulesOnAppendix Then
            Dim objARSchedulesAppendix As arSchedulesAppendix
            objARSchedulesAppendix = New arSchedulesAppendix(m_objSpecification, m_colSchedulesToPrint, m_objPrintOptions)
            rptSchedulesAppendix.Report = objARSchedulesAppendix
            Me.ReportFooter.NewPage = NewPage.Before
        Else
            rptSchedulesAppendix.Visible = False
        End If
    End Sub

#End Region

End Class
