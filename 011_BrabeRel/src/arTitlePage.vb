' Builds the title page of a printed specification as an ActiveReports report. The page has a
' title block, an optional revision summary listing each selected worksection's last revision, and
' header and footer rich text taken from the specification's page layout. The constructor loads
' the layout and binds its sections and controls. It then reads printer margins, applies print
' options and stylesheet fonts, and resizes controls to the page. The order matters because sizing
' inspects the header and footer text that styling loads. The report runs unbound: DataInitialize
' declares the fields, FetchData fills one row per call by walking a one-based collection with
' m_nIndex, and placeholders in headers and footers are replaced in Format events with
' specification values and in BeforePrint events with page numbering strings stored in shared
' fields.
Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports SpecData2
Imports MelreRix.SectionRevisionStatus
Imports System.Drawing.Printing

''' <summary>
''' Report class whose layout comes from an embedded rpx resource. The fields below are bound to its
''' sections and controls in code by InitializeReport rather than by a designer.
''' </summary>
Public Class arTitlePage
    Inherits ActiveReport

    ''' <summary>
    ''' Section fields are declared WithEvents so that the PageHeader and PageFooter Format and
    ''' BeforePrint handlers below attach to them once InitializeReport assigns them.
    ''' </summary>
    Private WithEvents ReportHeader As ReportHeader
    Private WithEvents PageHeader As PageHeader
    Private WithEvents GroupHeader1 As GroupHeader
    Private WithEvents GroupHeader2 As GroupHeader
    Private WithEvents Detail As Detail
    Private WithEvents GroupFooter2 As GroupFooter
    Private WithEvents GroupFooter1 As GroupFooter
    Private WithEvents PageFooter As PageFooter
    Private WithEvents ReportFooter As ReportFooter
    ''' <summary>
    ''' Control fields are filled by position from each section's Controls collection, so they stay
    ''' Nothing until InitializeReport runs.
    ''' </summary>
    Private Label1 As Label
    Private txtPageNumber As TextBox
    Private Label2 As Label
    Private txtPageTotal As TextBox
    Private rtfHeaderLeft As RichTextBox
    Private rtfHeaderCentre As RichTextBox
    Private rtfHeaderRight As RichTextBox
    Private lnHeader As Line
    Private txtDocumentTitle As TextBox
    Private txtDate As TextBox
    Private txtReportType As TextBox
    Private lblRevisionTitle As Label
    Private lblCode As Label
    Private lblSection As Label
    Private lblRevision As Label
    Private lblDated As Label
    Private txtDated As TextBox
    Private txtRevision As TextBox
    Private txtSection As TextBox
    Private txtCode As TextBox
    Private rtfFooterLeft As RichTextBox
    Private rtfFooterCentre As RichTextBox
    Private rtfFooterRight As RichTextBox
    Private lnFooter As Line
    Private m_objSpecification As Specification
    Private m_colSectionsToPrint As Collection
    ''' <summary>
    ''' One-based list of clsItemDetails rows for the revision summary. It stays Nothing when
    ''' ShowRevisionSummary is off, and MoveToNextItem treats that as no rows.
    ''' </summary>
    Private m_colSectionRevisionsInfo As Collection
    ''' <summary>
    ''' Position of the current summary row. MoveToNextItem increments it before each read, so 0
    ''' means no row has been fetched yet.
    ''' </summary>
    Private m_nIndex As Integer = 0
    Private m_objPrintOptions As clsPrintOptions
    ''' <summary>
    ''' The margin and width values below are computed once in InitializeCustom and only exposed
    ''' through the read-only properties. SetMargins takes the page margins from the print options
    ''' instead.
    ''' </summary>
    Private m_sngLeftMargin As Single
    Private m_sngRightMargin As Single
    Private m_sngTopMargin As Single
    Private m_sngBottomMargin As Single
    Private m_sngPrintWidth As Single
    Private m_sngPaperWidth As Single
    ''' <summary>
    ''' Declared Integer but assigned True or False. With Option Strict Off, True is stored as -1,
    ''' and IsPrintersInstalled converts any nonzero value back to True.
    ''' </summary>
    Private m_blnIsPrintersInstalled As Integer
    ''' <summary>
    ''' Page numbering strings written by SetPageNumbers and substituted into header and footer
    ''' placeholders by SetPageNumberingHeaderFooterInfo. They remain Nothing until SetPageNumbers
    ''' first succeeds.
    ''' </summary>
    Private m_strPageNumber As String
    Private m_strPageXofY As String
    Private m_strPageTotal As String

    ''' <summary>
    ''' InitializeReport must run first, because InitializeCustom reads and resizes the sections and
    ''' controls it binds.
    ''' </summary>
    <CLSCompliant(False)> Public Sub New(ByVal objSpecification As Specification, ByVal colSectionsToPrint As Collection, Optional ByVal objPrintOptions As clsPrintOptions = Nothing)

        InitializeReport()
        InitializeCustom(objSpecification, colSectionsToPrint, objPrintOptions)

    End Sub


    Public Sub InitializeReport()
        ' Loads the layout embedded as a resource alongside this type. Every binding below depends
        ' on it.
        Me.LoadLayout(Me.GetType, "BrabeRel.arTitlePage.rpx")
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), GroupHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), Detail)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), ReportFooter)
        ' Controls are taken by index, so reordering controls in the rpx layout would bind the
        ' wrong control or make the cast throw.
        Me.Label1 = CType(Me.PageHeader.Controls(0), Label)
        Me.txtPageNumber = CType(Me.PageHeader.Controls(1), TextBox)
        Me.Label2 = CType(Me.PageHeader.Controls(2), Label)
        Me.txtPageTotal = CType(Me.PageHeader.Controls(3), TextBox)
        Me.rtfHeaderLeft = CType(Me.PageHeader.Controls(4), RichTextBox)
        Me.rtfHeaderCentre = CType(Me.PageHeader.Controls(5), RichTextBox)
        Me.rtfHeaderRight = CType(Me.PageHeader.Controls(6), RichTextBox)
        Me.lnHeader = CType(Me.PageHeader.Controls(7), Line)
        Me.txtDocumentTitle = CType(Me.GroupHeader1.Controls(0), TextBox)
        Me.txtDate = CType(Me.GroupHeader1.Controls(1), TextBox)
        Me.txtReportType = CType(Me.GroupHeader1.Controls(2), TextBox)
        Me.lblRevisionTitle = CType(Me.GroupHeader2.Controls(0), Label)
        Me.lblCode = CType(Me.GroupHeader2.Controls(1), Label)
        Me.lblSection = CType(Me.GroupHeader2.Controls(2), Label)
        Me.lblRevision = CType(Me.GroupHeader2.Controls(3), Label)
        Me.lblDated = CType(Me.GroupHeader2.Controls(4), Label)
        Me.txtDated = CType(Me.Detail.Controls(0), TextBox)
        Me.txtRevision = CType(Me.Detail.Controls(1), TextBox)
        Me.txtSection = CType(Me.Detail.Controls(2), TextBox)
        Me.txtCode = CType(Me.Detail.Controls(3), TextBox)
        Me.rtfFooterLeft = CType(Me.PageFooter.Controls(0), RichTextBox)
        Me.rtfFooterCentre = CType(Me.PageFooter.Controls(1), RichTextBox)
        Me.rtfFooterRight = CType(Me.PageFooter.Controls(2), RichTextBox)
        Me.lnFooter = CType(Me.PageFooter.Controls(3), Line)

    End Sub

    Public ReadOnly Property PrinterLeftMargin() As Single
        Get
            Return m_sngLeftMargin
        End Get
    End Property

    Public ReadOnly Property PrinterRightMargin() As Single
        Get
            Return m_sngRightMargin
        End Get
    End Property

    Public ReadOnly Property PrinterTopMargin() As Single
        Get
            Return m_sngTopMargin
        End Get
    End Property

    Public ReadOnly Property PrinterBottomMargin() As Single
        Get
            Return m_sngBottomMargin
        End Get
    End Property

    Public ReadOnly Property ReportPrintWidth() As Single
        Get
            Return m_sngPrintWidth
        End Get
    End Property

    Public ReadOnly Property ReportPaperWidth() As Single
        Get
            Return m_sngPaperWidth
        End Get
    End Property

    Public ReadOnly Property IsPrintersInstalled() As Boolean
        Get
            Return m_blnIsPrintersInstalled
        End Get
    End Property

    Private Sub InitializeCustom(ByVal objSpecification As Specification, ByVal colSectionsToPrint As Collection, Optional ByVal objPrintOptions As clsPrintOptions = Nothing)

        Try
            ' Each margin is read from the default page settings, divided by 1440, offset by 0.2
            ' and rounded to two places: a margin of 100 gives 100/1440 ≈ 0.069, plus 0.2 is
            ' 0.269, rounded to 0.27. PaperSize.Width is in hundredths of an inch, so 827 becomes
            ' 8.27.
            If (PrinterSettings.InstalledPrinters.Count > 0) Then
                'get MarginLeft
                m_sngLeftMargin = Math.Round(CType(Me.Document.Printer, PrintDocument).DefaultPageSettings.Margins.Left / 1440 + 0.2, 2)
                'get MarginRight
                m_sngRightMargin = Math.Round(CType(Me.Document.Printer, PrintDocument).DefaultPageSettings.Margins.Right / 1440 + 0.2, 2)
                'get MarginTop
                m_sngTopMargin = Math.Round(CType(Me.Document.Printer, PrintDocument).DefaultPageSettings.Margins.Top / 1440 + 0.2, 2)
                'get MarginBottom
                m_sngBottomMargin = Math.Round(CType(Me.Document.Printer, PrintDocument).DefaultPageSettings.Margins.Bottom / 1440 + 0.2, 2)
                'get paperWidth
                m_sngPaperWidth = (CType(Me.Document.Printer, PrintDocument).DefaultPageSettings.PaperSize.Width) / 100
                'get printable area width
                m_sngPrintWidth = Me.PrintWidth
                m_blnIsPrintersInstalled = True
            Else
                ' Fallbacks used when no printer is installed. The Catch block repeats them for
                ' any failure while querying the printer, so both paths leave every field set.
                m_sngLeftMargin = 0.3
                m_sngRightMargin = 0.3
                m_sngTopMargin = 0.3
                m_sngBottomMargin = 0.3
                m_sngPaperWidth = 8.27
                m_sngPrintWidth = Me.PrintWidth
                m_blnIsPrintersInstalled = False
            End If
        Catch ex As System.Exception
            m_sngLeftMargin = 0.3
            m_sngRightMargin = 0.3
            m_sngTopMargin = 0.3
            m_sngBottomMargin = 0.3
            m_sngPaperWidth = 8.27
            m_sngPrintWidth = Me.PrintWidth
            m_blnIsPrintersInstalled = False
        End Try
        ' Stored after the printer block, so a failure there never prevents the specification,
        ' selection and options from being kept.
        m_objSpecification = objSpecification
        m_colSectionsToPrint = colSectionsToPrint
        m_objPrintOptions = objPrintOptions
        ' A default options object is built when none is passed, so every later use of
        ' m_objPrintOptions can dereference it without a null check.
        If m_objPrintOptions Is Nothing Then
            m_objPrintOptions = New clsPrintOptions(True, True, False, False, False, 0, False, "", True, False, _
                                                    False, False, False, False, False, "", False, False, False, True, _
                                                    "", False, 0, 0, False, 0, 0, 0, 0, 0, False, False, _
                                                    modPublicMethods.ExportType.PDF, False, 0, False, False, Nothing)
        End If
        ' The revision summary sections start hidden. They are shown only when the summary is
        ' requested and at least one selected worksection produced a row.
        Me.GroupHeader2.Visible = False
        Me.Detail.Visible = False
        Me.GroupFooter2.Visible = False
        If m_objPrintOptions.ShowRevisionSummary = True Then
            m_colSectionRevisionsInfo = GetSectionsRevisionsInfo()
            If Not m_colSectionRevisionsInfo Is Nothing AndAlso m_colSectionRevisionsInfo.Count > 0 Then
                Me.GroupHeader2.Visible = True
                Me.Detail.Visible = True
                Me.GroupFooter2.Visible = True
            End If
        End If
        ' SetStyles must precede SetControlsSize, which decides the header and footer column
        ' layout from the rich text SetStyles loads. SetMargins must also come first, because the
        ' spare width is computed from the margins it sets.
        SetStyles()
        SetMargins()
        SetControlsSize()
        ' MoveToNextItem increments before reading, so starting at 0 makes the first fetch read
        ' item 1 of the one-based collection.
        m_nIndex = 0 'reset the index

    End Sub

    ''' <summary>
    ''' Page margins come from the print options, each divided by TWIPS_TOINCHES. The printer
    ''' margins measured in InitializeCustom are not used here.
    ''' </summary>
    Private Sub SetMargins()
        With Me.PageSettings
            .Margins.Top = m_objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Margins.Bottom = m_objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Margins.Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Margins.Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub

    ''' <summary>
    ''' Widens the layout to fill the paper, then collapses empty header and footer columns. The
    ''' column merging runs even when no spare width was found.
    ''' </summary>
    Private Sub SetControlsSize()
        Dim sngTotal As Single
        With Me.PageSettings
            ' sngTotal is the unused width. For paper 8.27 with margins of 0.5 each and a print
            ' width of 6.5, it is 8.27 - 7.5 = 0.77, and PrintWidth grows to 7.27.
            sngTotal = .PaperWidth - (.Margins.Right + .Margins.Left + Me.PrintWidth)
            If sngTotal > 0 Then
                Me.PrintWidth = Me.PrintWidth + sngTotal
                'extend controls if any
                'Note: Alignment and Left Property is not affected by Margins or Printer Working Area
                With Me.txtDocumentTitle
                    .Width = .Width + sngTotal
                End With
                With Me.txtReportType
                    .Width = .Width + sngTotal
                End With
                With Me.txtDate
                    .Width = .Width + sngTotal
                End With
                With Me.lblDated
                    .Width = .Width + sngTotal
                End With
                ' Header and footer rich text boxes become three equal columns placed end to end
                ' from the left box's position. With a PrintWidth of 7.27, each is about 2.42
                ' wide.
                With Me.rtfHeaderLeft
                    .Width = PrintWidth / 3
                End With
                With Me.rtfHeaderCentre
                    .Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
                    .Width = PrintWidth / 3
                End With
                With Me.rtfHeaderRight
                    .Left = rtfHeaderCentre.Left + rtfHeaderCentre.Width
                    .Width = PrintWidth / 3
                End With
                With Me.rtfFooterLeft
                    .Width = PrintWidth / 3
                End With
                With Me.rtfFooterCentre
                    .Left = rtfFooterLeft.Left + rtfFooterLeft.Width
                    .Width = PrintWidth / 3
                End With
                With Me.rtfFooterRight
                    .Left = rtfFooterCentre.Left + rtfFooterCentre.Width
                    .Width = PrintWidth / 3
                End With
                ' All three footer boxes are given the same Top, so they stay level with each
                ' other.
                rtfFooterLeft.Top = Me.PageFooter.Height
                rtfFooterCentre.Top = PageFooter.Height
                rtfFooterRight.Top = PageFooter.Height
                With Me.lblRevisionTitle
                    .Width = .Width + sngTotal
                End With
                ' The spare width is shared equally over the four summary columns, each chained to
                ' start where the previous one ends. A spare width of 0.77 adds about 0.19 to
                ' each.
                With Me.txtCode
                    .Width = .Width + (sngTotal / 4)
                End With
                With Me.txtSection
                    .Left = txtCode.Left + txtCode.Width
                    .Width = .Width + (sngTotal / 4)
                End With
                With Me.txtRevision
                    .Left = txtSection.Left + txtSection.Width
                    .Width = .Width + (sngTotal / 4)
                End With
                With Me.txtDated
                    .Left = txtRevision.Left + txtRevision.Width
                    .Width = .Width + (sngTotal / 4)
                End With
                'change the width of lblcode
                lblCode.Width = txtCode.Width
                ' Column headings copy position and width from the detail columns so each heading
                ' stays over its values. lblDated ends with txtDated's width, replacing the
                ' widening applied to it earlier.
                lblSection.Left = txtSection.Left
                lblSection.Width = txtSection.Width
                lblRevision.Left = txtRevision.Left
                lblRevision.Width = txtRevision.Width
                lblDated.Left = txtDated.Left
                lblDated.Width = txtDated.Width
            End If
        End With
        ' A rich text box whose text is a single carriage return is treated as empty. The layout
        ' changes only when just the right, just the centre or just the left box is filled, or
        ' when left and right are filled with centre empty. Every other combination keeps the
        ' three columns.
        If Me.rtfHeaderLeft.Text = Chr(13) Then
            If Me.rtfHeaderCentre.Text = Chr(13) Then
                ' All three boxes empty: nothing is moved or hidden.
                If Me.rtfHeaderRight.Text = Chr(13) Then
                Else
                    'only right has a value
                    With Me.rtfHeaderRight
                        ' The only filled box moves to the left box's position and spans
                        ' PrintWidth, and the other two are hidden.
                        .Left = Me.rtfHeaderLeft.Left
                        .Width = PrintWidth
                    End With
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderCentre.Visible = False
                End If
            ElseIf Me.rtfHeaderRight.Text = Chr(13) Then
                'only one column that takes up the entire width of page
                Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left
                Me.rtfHeaderCentre.Width = PrintWidth
                Me.rtfHeaderLeft.Visible = False
                Me.rtfHeaderRight.Visible = False
            End If
        ElseIf Me.rtfHeaderCentre.Text = Chr(13) Then
            If Me.rtfHeaderRight.Text = Chr(13) Then
                'only one column that takes up the entire width of page
                Me.rtfHeaderLeft.Width = PrintWidth
                Me.rtfHeaderCentre.Visible = False
                Me.rtfHeaderRight.Visible = False
            Else
                ' Left and right share the width in halves, with right starting where left ends. A
                ' PrintWidth of 7.27 gives about 3.64 each.
                Me.rtfHeaderLeft.Width = PrintWidth / 2
                Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left + Me.rtfHeaderLeft.Width
                Me.rtfHeaderRight.Width = PrintWidth / 2
                Me.rtfHeaderCentre.Visible = False
            End If
        End If
        ' Footer columns follow the same rules as the header columns above.
        If Me.rtfFooterLeft.Text = Chr(13) Then
            If Me.rtfFooterCentre.Text = Chr(13) Then
                If Me.rtfFooterRight.Text = Chr(13) Then
                Else
                    'only right has a value
                    With Me.rtfFooterRight
                        .Left = Me.rtfFooterLeft.Left
                        .Width = PrintWidth
                    End With
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterCentre.Visible = False
                End If
            ElseIf Me.rtfFooterRight.Text = Chr(13) Then
                'only one column that takes up the entire width of page
                Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left
                Me.rtfFooterCentre.Width = PrintWidth
                Me.rtfFooterLeft.Visible = False
                Me.rtfFooterRight.Visible = False
            End If
        ElseIf Me.rtfFooterCentre.Text = Chr(13) Then
            If Me.rtfFooterRight.Text = Chr(13) Then
                'only one column that takes up the entire width of page
                Me.rtfFooterLeft.Width = PrintWidth
                Me.rtfFooterCentre.Visible = False
                Me.rtfFooterRight.Visible = False
            Else
                Me.rtfFooterLeft.Width = PrintWidth / 2
                Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left + Me.rtfFooterLeft.Width
                Me.rtfFooterRight.Width = PrintWidth / 2
                Me.rtfFooterCentre.Visible = False
            End If
        End If
        ' Separator lines are drawn only when the stylesheet's ShowHeaderFooterOnTitlePage is on.
        ' Header and footer visibility is decided separately in PageHeader_Format from the print
        ' options.
        With m_objSpecification.StyleSheet
            If .ShowHeaderFooterOnTitlePage Then
                If .ShowHeaderSeparatorLine Then
                    ' The line starts at the left column's Left and spans PrintWidth, so it
                    ' matches the header width after any widening.
                    Me.lnHeader.Left = Me.rtfHeaderLeft.Left
                    Me.lnHeader.Width = PrintWidth
                    Me.lnHeader.Visible = True
                Else
                    Me.lnHeader.Visible = False
                End If
                If .ShowFooterSeparatorLine Then
                    Me.lnFooter.Left = Me.rtfFooterLeft.Left
                    Me.lnFooter.Width = PrintWidth
                    Me.lnFooter.Visible = True
                Else
                    Me.lnFooter.Visible = False
                End If
            Else
                Me.lnHeader.Visible = False
                Me.lnFooter.Visible = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies fonts and colours from the specification's stylesheet into the report's named styles,
    ''' then loads the header and footer rich text from the page layout.
    ''' </summary>
    Private Sub SetStyles()
        Dim i As Integer
        Dim oCharFormat As CharFormat = Nothing
        Dim strStyle As String = ""
        Dim nRed As Integer
        Dim nBlue As Integer
        Dim nGreen As Integer

        For i = 0 To Me.StyleSheet.Count - 1
            ' DocumentTitle and RevisionInfo take the SpecificationTitle format, while ReportType
            ' and Date both take ProjectDate.
            If Me.StyleSheet.Item(i).Name = "DocumentTitle" Then
                strStyle = "DocumentTitle"
                oCharFormat = m_objSpecification.StyleSheet.SpecificationTitle

            ElseIf Me.StyleSheet.Item(i).Name = "ReportType" Then
                strStyle = "ReportType"
                oCharFormat = m_objSpecification.StyleSheet.ProjectDate

            ElseIf Me.StyleSheet.Item(i).Name = "Date" Then
                strStyle = "Date"
                oCharFormat = m_objSpecification.StyleSheet.ProjectDate

            ElseIf Me.StyleSheet.Item(i).Name = "RevisionInfo" Then
                strStyle = "RevisionInfo"
                oCharFormat = m_objSpecification.StyleSheet.SpecificationTitle

            End If

            If strStyle <> "" Then
                With Me.StyleSheet.Item(strStyle)
                    .FontName = oCharFormat.Font
                    ' The stored colour code is split into red, green and blue through the ByRef
                    ' arguments before the colour is built.
                    modPublicMethods.GetColorCodeToRGB(oCharFormat.Color, nRed, nGreen, nBlue)
                    .ForeColor = System.Drawing.Color.FromArgb(nRed, nGreen, nBlue)
                    ' RevisionInfo receives only the font name and colour. Its size and emphasis
                    ' stay as the layout defines them.
                    If Not strStyle = "RevisionInfo" Then
                        ' The CharFormat size is divided by 20, so a stored 240 gives a 12 point
                        ' font.
                        .FontSize = oCharFormat.FontSize / 20
                        .FontBold = oCharFormat.Bold
                        .FontItalic = oCharFormat.Italic
                        .FontStrikeThrough = oCharFormat.Strikeout
                        .FontUnderline = oCharFormat.Underline
                    End If
                End With
            End If
        Next i

        With m_objSpecification.PageLayout
            ' Raw RTF is loaded here. Its placeholders are replaced later, in the Format and
            ' BeforePrint handlers.
            rtfHeaderLeft.RTF = .HeaderLeft
            rtfHeaderCentre.RTF = .HeaderCentre
            rtfHeaderRight.RTF = .HeaderRight
            rtfFooterLeft.RTF = .FooterLeft
            rtfFooterCentre.RTF = .FooterCentre
            rtfFooterRight.RTF = .FooterRight
        End With
    End Sub

    ''' <summary>
    ''' The report is unbound: these field names are registered here and given values in FetchData.
    ''' </summary>
    Private Sub arTitlePage_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        Me.Fields.Add("DocumentTitle")
        Me.Fields.Add("Date")
        Me.Fields.Add("ReportType")
        Me.Fields.Add("SectionKey")
        Me.Fields.Add("SectionTitle")
        Me.Fields.Add("LastRevisionCode")
        Me.Fields.Add("Dated")
    End Sub

    ''' <summary>
    ''' Called by the engine once per row. Setting EOF to True ends the data.
    ''' </summary>
    Private Sub arTitlePage_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        Dim objItemDetails As clsItemDetails = Nothing
        Dim strSectionGrouping As String = ""

        With Me.Fields
            ' The title block fields are assigned on every call, before EOF is decided.
            .Item("DocumentTitle").Value = m_objSpecification.Title
            ' Uses today's date in the system long date format, whereas the header and footer Date
            ' placeholders use d MMM yyyy.
            .Item("Date").Value = FormatDateTime(Today, DateFormat.LongDate)
            SetReportTypeValue()
        End With

        ' When the summary is off, the first fetch reports EOF, so no detail rows are produced.
        If m_objPrintOptions.ShowRevisionSummary = True Then
            eArgs.EOF = Not MoveToNextItem()

            If Not eArgs.EOF Then

                ' Indexing is one-based, and m_nIndex was just advanced and checked, so it lies
                ' between 1 and Count here.
                objItemDetails = m_colSectionRevisionsInfo(m_nIndex)

                If Not objItemDetails Is Nothing Then
                    With objItemDetails
                        If .GroupKey <> "" Then
                            strSectionGrouping = .GroupKey
                            ' For prelims, a multi-character group key is cut to its last
                            ' character. Group key AB with section key 10 gives B10, otherwise
                            ' AB10. An empty group key leaves just the section key.
                            If m_objPrintOptions.IsPrelims _
                            AndAlso .GroupKey.Length > 1 Then
                                strSectionGrouping = .GroupKey.Substring(.GroupKey.Length - 1)
                            End If
                        End If

                        Me.Fields("SectionKey").Value = strSectionGrouping & .SectionKey
                        Me.Fields("SectionTitle").Value = .SectionTitle
                        Me.Fields("LastRevisionCode").Value = .LastRevisionCode
                        Me.Fields("Dated").Value = .LastRevisionDated
                    End With
                End If
            End If
        Else
            eArgs.EOF = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the title block's ReportType field. Unlike SetReportTypeHeaderFooter, smNone shows the
    ''' document subtitle when ShowDocumentSubtitle is on, and a single space otherwise.
    ''' </summary>
    Private Sub SetReportTypeValue()
        Select Case m_objPrintOptions.ReportType
            Case smReportType.smNone
                If m_objPrintOptions.ShowDocumentSubtitle Then
                    Me.Fields.Item("ReportType").Value = m_objPrintOptions.DocumentSubtitle
                Else
                    Me.Fields("ReportType").Value = " "
                End If

            Case smReportType.smCAAR
                Me.Fields.Item("ReportType").Value = "Contract Administrator's Action Report "
            Case smReportType.smMAR
                Me.Fields.Item("ReportType").Value = "Main Contractor's Actions Report "
            Case smReportType.smML
                Me.Fields.Item("ReportType").Value = "Maintenance Log "
            Case smReportType.smPR
                Me.Fields.Item("ReportType").Value = "Manufacturer's Product Report "
            Case smReportType.smHS
                Me.Fields.Item("ReportType").Value = "Health and Safety Considerations "
            ' Any other report type leaves the field unchanged.
            Case Else
        End Select
    End Sub


    ''' <summary>
    ''' Advances the index, then tests it. With three rows, successive calls give 1, 2 and 3 as True
    ''' and 4 as False. A missing collection always returns False.
    ''' </summary>
    Private Function MoveToNextItem() As Boolean
        m_nIndex += 1
        If Not (m_colSectionRevisionsInfo) Is Nothing Then
            If m_nIndex > m_colSectionRevisionsInfo.Count Then
                Return (False)
            Else
                Return (True)
            End If
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Builds one clsItemDetails per selected worksection for the revision summary, in group order
    ''' and then worksection order.
    ''' </summary>
    Private Function GetSectionsRevisionsInfo() As Collection
        Dim colSectionsRevisionsInfo As Collection
        Dim objGroup As Group
        Dim objWorksection As Worksection
        Dim objRevision As Revision
        Dim blnCompleteRevision As Boolean

        colSectionsRevisionsInfo = New Collection
        blnCompleteRevision = False


        For Each objGroup In m_objSpecification.Groups
            For Each objWorksection In objGroup.Worksections
                ' Any exception inside this block, including the lookup of the last revision,
                ' drops that worksection from the summary while the loop continues.
                Try
                    ' The last revision is the item at position Count, and it is read before
                    ' selection is checked.
                    objRevision = objWorksection.Revisions.Item(objWorksection.Revisions.Count)
                    ' IsSectionSelected is given the group key, the worksection key and the
                    ' selection passed to the constructor. Unselected worksections add nothing.
                    If IsSectionSelected(objGroup.Key, objWorksection.WorksectionKey, m_colSectionsToPrint) Then
                        Dim objItemDetails As clsItemDetails

                        objItemDetails = New clsItemDetails

                        With objItemDetails
                            .GroupKey = objGroup.Key
                            .SectionKey = objWorksection.WorksectionKey
                            .SectionTitle = objWorksection.Title

                            ' Both operands of And are evaluated. Because IsCompleteRevision
                            ' always returns True, the outcome depends only on a revision
                            ' existing. Otherwise the code and date each become a single space.
                            If objWorksection.Revisions.Count > 0 And IsCompleteRevision(objGroup.Key, objWorksection.WorksectionKey) = True Then
                                .LastRevisionCode = objRevision.Code
                                ' Dates are shown as day, abbreviated month name and four-digit
                                ' year.
                                .LastRevisionDated = Format(objRevision.DateTime, "d MMM yyyy")
                            Else
                                .LastRevisionCode = " "
                                .LastRevisionDated = " "
                            End If
                        End With

                        colSectionsRevisionsInfo.Add(objItemDetails)
                    End If
                Catch ex As Exception
                End Try

            Next objWorksection
        Next objGroup

        Return colSectionsRevisionsInfo

    End Function

    Private Function IsCompleteRevision(ByVal strGroupKey As String, ByVal strSectionKey As String) As Boolean
        Return True 'No need to enforce complete revision number in title page 
    End Function

    ''' <summary>
    ''' Runs each time the page header is formatted. It sets visibility for both header and footer
    ''' from one option; PageFooter_Format does not set visibility itself.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        Me.PageHeader.Visible = m_objPrintOptions.ShowHeaderAndFooterOnTitlePage
        Me.PageFooter.Visible = m_objPrintOptions.ShowHeaderAndFooterOnTitlePage
        ' Worksection placeholders are blanked with a space, because the title page belongs to no
        ' worksection. Specification placeholders are filled afterwards.
        ClearWorksectionFields(Me.rtfHeaderLeft)
        ClearWorksectionFields(Me.rtfHeaderCentre)
        ClearWorksectionFields(Me.rtfHeaderRight)
        ReplaceSpecificationFields(Me.rtfHeaderLeft)
        ReplaceSpecificationFields(Me.rtfHeaderCentre)
        ReplaceSpecificationFields(Me.rtfHeaderRight)
        'Need to reset alignment because rich text boxes behave like screen objs to check shape text and writing rtf for multiple format
        Me.rtfHeaderLeft.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Left
        Me.rtfHeaderCentre.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center
        Me.rtfHeaderRight.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right
    End Sub


    Private Sub ClearWorksectionFields(ByVal rtfTextBox As RichTextBox)
        rtfTextBox.ReplaceField("SectionCode", " ")
        rtfTextBox.ReplaceField("SectionTitle", " ")
        rtfTextBox.ReplaceField("SectionStatus", " ")
        rtfTextBox.ReplaceField("SectRevDate", " ")
        rtfTextBox.ReplaceField("SectRevNumber", " ")
        rtfTextBox.ReplaceField("SectRevPurpose", " ")
    End Sub

    ''' <summary>
    ''' Any exception from SetPageNumbers is swallowed, leaving the previous page strings in place.
    ''' These are Nothing before the first success.
    ''' </summary>
    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint
        Try
            SetPageNumbers()
        Catch ex As Exception
        End Try
        'Some of the header fields are evaluated in the format event.
        'Replace these with the correct values in the before print event.
        SetPageNumberingHeaderFooterInfo(Me.rtfHeaderLeft)
        SetPageNumberingHeaderFooterInfo(Me.rtfHeaderCentre)
        SetPageNumberingHeaderFooterInfo(Me.rtfHeaderRight)
    End Sub

    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format
        'any other fields that is populated after the print event
        ClearWorksectionFields(Me.rtfFooterLeft)
        ClearWorksectionFields(Me.rtfFooterCentre)
        ClearWorksectionFields(Me.rtfFooterRight)

        ReplaceSpecificationFields(Me.rtfFooterLeft)
        ReplaceSpecificationFields(Me.rtfFooterCentre)
        ReplaceSpecificationFields(Me.rtfFooterRight)
        'Need to reset alignment because rich text boxes behave like screen objs to check shape text and writing rtf for multiple format
        Me.rtfFooterLeft.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Left
        Me.rtfFooterCentre.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center
        Me.rtfFooterRight.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right
    End Sub


    ''' <summary>
    ''' Mirrors PageHeader_BeforePrint. SetPageNumbers runs again here, so the footer uses numbers
    ''' computed at its own print time.
    ''' </summary>
    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint
        Try
            SetPageNumbers()
        Catch ex As Exception
        End Try
        SetPageNumberingHeaderFooterInfo(Me.rtfFooterLeft)
        SetPageNumberingHeaderFooterInfo(Me.rtfFooterCentre)
        SetPageNumberingHeaderFooterInfo(Me.rtfFooterRight)
    End Sub

    ''' <summary>
    ''' Date and Time come from Now at format time. Time uses h:mmtt, which gives values such as
    ''' 3:07PM.
    ''' </summary>
    Private Sub ReplaceSpecificationFields(ByVal rtfTextBox As RichTextBox)
        rtfTextBox.ReplaceField("Project", m_objSpecification.Title)
        rtfTextBox.ReplaceField("Date", Format(Now(), "d MMM yyyy"))
        rtfTextBox.ReplaceField("Time", Format(Now(), "h:mmtt"))
        SetReportTypeHeaderFooter(rtfTextBox)
        rtfTextBox.ReplaceField("DocumentSubtitle", m_objPrintOptions.DocumentSubtitle)
    End Sub
    ''' <summary>
    ''' Fills the ReportType placeholder. Here smNone always gives a single space; the subtitle is
    ''' reached only through the separate DocumentSubtitle placeholder.
    ''' </summary>
    Private Sub SetReportTypeHeaderFooter(ByVal rtfTextBox As RichTextBox)
        Dim strReportType As String = ""

        Select Case m_objPrintOptions.ReportType
            Case smReportType.smNone
                strReportType = " "
            Case smReportType.smCAAR
                strReportType = "Contract Administrator's Action Report "
            Case smReportType.smMAR
                strReportType = "Main Contractor's Actions Report "
            Case smReportType.smML
                strReportType = "Maintenance Log "
            Case smReportType.smPR
                strReportType = "Manufacturer's Product Report "
            Case smReportType.smHS
                strReportType = "Health and Safety considerations "
            Case Else
        End Select

        rtfTextBox.ReplaceField("ReportType", strReportType)

    End Sub

    ''' <summary>
    ''' Only SectionSpecificPageNumbering is tested. When it is on, all three strings become a
    ''' single space.
    ''' </summary>
    Private Sub SetPageNumbers()
        'If section specific page numbering or preliminary section is turned on, the page number displayed
        'in the title page is a blank space 

        If m_objPrintOptions.SectionSpecificPageNumbering Then
            Me.m_strPageNumber = " "
            Me.m_strPageTotal = " "
            Me.m_strPageXofY = " "
        Else
            ' The engine's page number plus StartPageOffset, converted under Option Strict Off.
            ' Page 1 with offset 2 gives 3, and with a PageTotal of 10 the XofY string becomes
            ' "Page 3  of  10", with two spaces on each side of "of".
            Me.m_strPageNumber = Me.txtPageNumber.Value + m_objPrintOptions.StartPageOffset
            ' The total is taken from the print options rather than counted from this report.
            Me.m_strPageTotal = m_objPrintOptions.PageTotal
            Me.m_strPageXofY = "Page " & Me.m_strPageNumber & "  of  " & Me.m_strPageTotal
        End If

    End Sub

    Private Sub SetPageNumberingHeaderFooterInfo(ByVal rtfTextBox As RichTextBox)
        'The reason that this has to be done this way, rather than just using a textbox control method
        'macro ({PageNo}), is that page number can't be TOC field.  If a textbox control is used, 
        '1. the page number can't be a field since the value is computed at format event.
        '2. If the textbox contains both a pagenumber and non-pagenumber text (eg. ({PageNumber} of {TotalPage}), 
        'then the whole textbox is treated as text rather one is field, another one is not.  
        '3. If the textbox containg both pagexofy and  logo image, then the image does not show.
        'so the code below is a workaround
        Try
            ' If one replacement throws, the remaining placeholders in this box are left as they
            ' are.
            rtfTextBox.ReplaceField("PageNo", Me.m_strPageNumber)
            rtfTextBox.ReplaceField("PageTotal", Me.m_strPageTotal)
            rtfTextBox.ReplaceField("PageXofY", Me.m_strPageXofY)
        Catch ex As Exception
        End Try
    End Sub

End Class
