' Builds a title-page report whose body is a rich-text cover sheet read from a file, framed by
' three-part rich-text headers and footers. The constructor loads the layout, binds each control
' by its index, copies the header and footer texts from the specification's page layout, reads the
' cover sheet file, then applies margins and arranges the header and footer boxes around the ones
' that are empty. When the report runs, the report header's Format fills project, date, time,
' report type and subtitle fields in all six boxes. Each page header and page footer then blanks
' the worksection fields on Format and fills page-number fields on BeforePrint. The page strings
' are shared fields, recomputed by both BeforePrint handlers.
Option Strict Off
Option Explicit On

Imports SpecData2
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' Title-page report that takes its section and control layout from an embedded layout file, not
''' from designer code.
''' </summary>
Public Class arCustomTitlePage
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' WithEvents is needed so the Handles clauses below take effect. These fields are Nothing
    ''' until InitializeReport looks the sections up by name.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter

#Region "Controls"
    ''' <summary>
    ''' Each control is found by its position in its section's Controls collection, so reordering
    ''' controls in the layout file would break the casts in InitializeReport.
    ''' </summary>
    Private Label2 As DataDynamics.ActiveReports.Label
    Private txtPageNumber As DataDynamics.ActiveReports.TextBox
    Private Label3 As DataDynamics.ActiveReports.Label
    Private txtPageTotal As DataDynamics.ActiveReports.TextBox
    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private lnHeader As DataDynamics.ActiveReports.Line
    Private RichTextBox1 As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    Private lnFooter As DataDynamics.ActiveReports.Line
#End Region

#Region "Member variables"
    Private m_objSpecification As SpecData2.Specification
    Private m_strCoverSheetRTF As String
    Private m_objPrintOptions As clsPrintOptions
    ''' <summary>
    ''' Page strings written by SetPageNumbers and read by SetPageNumberingHeaderFooterInfo. They
    ''' stay Nothing until the first successful SetPageNumbers call.
    ''' </summary>
    Private m_strPageNumber As String
    Private m_strPageXofY As String
    Private m_strPageTotal As String
#End Region

    ''' <summary>
    ''' The layout must be bound before InitializeCustom runs, because InitializeCustom writes to
    ''' the rich text boxes and measures them.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByVal objSpecification As Specification, ByVal objPrintOptions As clsPrintOptions)
        MyBase.New()
        Me.InitializeReport()
        Me.InitializeCustom(objSpecification, objPrintOptions)
    End Sub

    Public Sub InitializeReport()
        ' The sections and controls looked up below exist only after this layout has loaded.
        Me.LoadLayout(Me.GetType, "BrabeRel.arCustomTitlePage.rpx")
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        Me.Label2 = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.txtPageNumber = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.Label3 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.txtPageTotal = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.rtfHeaderLeft = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfHeaderCentre = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfHeaderRight = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.RichTextBox)
        Me.lnHeader = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Line)
        Me.RichTextBox1 = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfFooterLeft = CType(Me.PageFooter.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfFooterCentre = CType(Me.PageFooter.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfFooterRight = CType(Me.PageFooter.Controls(2), DataDynamics.ActiveReports.RichTextBox)
        Me.lnFooter = CType(Me.PageFooter.Controls(3), DataDynamics.ActiveReports.Line)
    End Sub

    ''' <summary>
    ''' SetHeaderFooterData must come before SetControlsSize, which chooses column widths from the
    ''' boxes' text. SetMargins must also come first, because the print width is derived from the
    ''' margins.
    ''' </summary>
    Private Sub InitializeCustom(ByVal objSpecification As Specification, ByVal objPrintOptions As clsPrintOptions)

        Me.m_objSpecification = objSpecification
        Me.m_objPrintOptions = objPrintOptions

        Call SetHeaderFooterData()
        Me.m_strCoverSheetRTF = GetCoverSheetRTFString()

        SetMargins()
        SetControlsSize()
    End Sub

    Private Sub SetMargins()
        With PageSettings.Margins
            ' Each print-option margin is divided by TWIPS_TOINCHES before it is assigned to the
            ' page margins.
            .Top = m_objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Bottom = m_objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub

    Private Sub SetHeaderFooterData()
        ' With no specification, the boxes keep whatever RTF the layout file holds.
        If Not m_objSpecification Is Nothing Then
            With m_objSpecification.PageLayout
                Me.rtfHeaderLeft.RTF = .HeaderLeft
                Me.rtfHeaderCentre.RTF = .HeaderCentre
                Me.rtfHeaderRight.RTF = .HeaderRight

                Me.rtfFooterLeft.RTF = .FooterLeft
                Me.rtfFooterCentre.RTF = .FooterCentre
                Me.rtfFooterRight.RTF = .FooterRight
            End With
        End If
    End Sub

    Private Sub SetControlsSize()
        With PageSettings
            ' Example: paper 8.5 wide with left and right margins of 1 gives 8.5 - 1 - 1 - 0.3 =
            ' 6.2, so each header or footer third is about 2.067 wide.
            PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left - 0.3

            ' The cover sheet box keeps its layout left edge and stretches to the right edge of
            ' the print width.
            RichTextBox1.Width = PrintWidth - RichTextBox1.Left

            ' Start with three equal columns placed side by side from the left box's edge. The
            ' checks below then widen single or paired boxes.
            rtfHeaderLeft.Width = PrintWidth / 3
            rtfHeaderCentre.Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
            rtfHeaderCentre.Width = PrintWidth / 3
            rtfHeaderRight.Left = rtfHeaderCentre.Left + rtfHeaderCentre.Width
            rtfHeaderRight.Width = PrintWidth / 3

            rtfFooterLeft.Width = PrintWidth / 3
            rtfFooterCentre.Left = rtfFooterLeft.Left + rtfFooterLeft.Width
            rtfFooterCentre.Width = PrintWidth / 3
            rtfFooterRight.Left = rtfFooterCentre.Left + rtfFooterCentre.Width
            rtfFooterRight.Width = PrintWidth / 3
        End With
        ' A box whose Text is only a carriage return counts as empty. Only right: it moves left
        ' and spans the full width. Only centre: the same for centre. Only left: left spans the
        ' full width. Left and right: each takes half. The other combinations keep the thirds.
        If rtfHeaderLeft.Text = ControlChars.Cr Then
            If rtfHeaderCentre.Text = ControlChars.Cr Then
                If rtfHeaderRight.Text = ControlChars.Cr Then
                    ' All three header boxes are empty, so the thirds are left as they are and the
                    ' footer is arranged next.
                    GoTo DO_FOOTER
                Else
                    'print extreme right only
                    rtfHeaderRight.Left = rtfHeaderLeft.Left
                    rtfHeaderRight.Width = PrintWidth
                    rtfHeaderLeft.Visible = False
                    rtfHeaderCentre.Visible = False
                End If
            Else
                If rtfHeaderRight.Text = ControlChars.Cr Then
                    'print  centre only
                    rtfHeaderCentre.Left = rtfHeaderLeft.Left
                    rtfHeaderCentre.Width = PrintWidth
                    rtfHeaderLeft.Visible = False
                    rtfHeaderRight.Visible = False
                End If
            End If
        Else
            If rtfHeaderCentre.Text = ControlChars.Cr Then
                If rtfHeaderRight.Text = ControlChars.Cr Then
                    'print  left only
                    rtfHeaderLeft.Width = PrintWidth
                    rtfHeaderCentre.Visible = False
                    rtfHeaderRight.Visible = False
                Else
                    'print  left and right
                    rtfHeaderLeft.Width = PrintWidth / 2
                    ' Example: with a print width of 6.2, left is 3.1 wide and right starts 3.1
                    ' after left's edge, also 3.1 wide.
                    rtfHeaderRight.Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
                    rtfHeaderRight.Width = PrintWidth / 2
                    rtfHeaderCentre.Visible = False
                End If
            End If
        End If
        '****************************
DO_FOOTER:
        ' The footer uses the same decision table as the header, on its own three boxes.
        If rtfFooterLeft.Text = ControlChars.Cr Then
            If rtfFooterCentre.Text = ControlChars.Cr Then
                If rtfFooterRight.Text = ControlChars.Cr Then
                    ' All three footer boxes are empty, so their widths stay in thirds and only
                    ' the separator lines remain.
                    GoTo DO_LINES
                Else
                    'print extreme right only
                    rtfFooterRight.Left = rtfFooterLeft.Left
                    rtfFooterRight.Width = PrintWidth
                    rtfFooterLeft.Visible = False
                    rtfFooterCentre.Visible = False
                End If
            Else
                If rtfFooterRight.Text = ControlChars.Cr Then
                    'print  centre only
                    rtfFooterCentre.Left = rtfFooterLeft.Left
                    rtfFooterCentre.Width = PrintWidth
                    rtfFooterLeft.Visible = False
                    rtfFooterRight.Visible = False
                End If
            End If
        Else
            If rtfFooterCentre.Text = ControlChars.Cr Then
                If rtfFooterRight.Text = ControlChars.Cr Then
                    'print  left only
                    rtfFooterLeft.Width = PrintWidth
                    rtfFooterCentre.Visible = False
                    rtfFooterRight.Visible = False
                Else
                    'print  left and right
                    rtfFooterLeft.Width = PrintWidth / 2
                    rtfFooterRight.Left = rtfFooterLeft.Left + rtfFooterLeft.Width
                    rtfFooterRight.Width = PrintWidth / 2
                    rtfFooterCentre.Visible = False
                End If
            End If
        End If
DO_LINES:
        With m_objSpecification.StyleSheet
            ' The lines span the full print width only when the style sheet turns on the
            ' title-page header and footer and turns on the matching separator. In every other
            ' case both lines are hidden.
            If .ShowHeaderFooterOnTitlePage Then
                If .ShowHeaderSeparatorLine Then
                    ' The left header box's Left is never changed above, so the line starts at the
                    ' same edge as the header text.
                    lnHeader.Left = rtfHeaderLeft.Left
                    lnHeader.Width = PrintWidth
                    lnHeader.Visible = True
                Else
                    lnHeader.Visible = False
                End If

                If .ShowFooterSeparatorLine Then
                    lnFooter.Left = rtfFooterLeft.Left
                    lnFooter.Width = PrintWidth
                    lnFooter.Visible = True
                Else
                    lnFooter.Visible = False
                End If
            Else
                lnHeader.Visible = False
                lnFooter.Visible = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads the whole custom title page file as text. Any exception, such as a missing path, is
    ''' swallowed. An empty or failed read returns a plain-text placeholder instead of an empty
    ''' string.
    ''' </summary>
    Private Function GetCoverSheetRTFString() As String
        Dim myFileStream As System.IO.StreamReader
        Dim strRtfText As String
        strRtfText = ""
        myFileStream = Nothing
        Try
            myFileStream = New System.IO.StreamReader(m_objPrintOptions.CustomTitlePagePath)
            If Not myFileStream Is Nothing Then
                ' Peek returns -1 at end of stream, so an empty file leaves strRtfText empty.
                If myFileStream.Peek() > -1 Then
                    strRtfText = myFileStream.ReadToEnd()
                End If
            End If
        Catch ex As Exception
        End Try

        If strRtfText = "" Then
            strRtfText = "COULD NOT FIND RTF FILE!"
        End If

        ' Closing happens after the Try block, so a stream that opened but failed while reading is
        ' still closed. If the constructor threw, the variable is still Nothing and there is
        ' nothing to close.
        If Not myFileStream Is Nothing Then
            myFileStream.Close()
        End If

        Return strRtfText
    End Function

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' The string is read once in the constructor and assigned again each time the detail
        ' section formats.
        If Not m_strCoverSheetRTF Is Nothing Then
            RichTextBox1.RTF = m_strCoverSheetRTF
        End If
    End Sub

    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        ' Both sections' visibility comes from the print options. The separator lines use the
        ' style sheet's flag in SetControlsSize instead.
        PageHeader.Visible = m_objPrintOptions.ShowHeaderAndFooterOnTitlePage
        PageFooter.Visible = m_objPrintOptions.ShowHeaderAndFooterOnTitlePage
        ' The title page has no worksection, so section fields are replaced with a single space
        ' rather than left as field markers.
        Call ClearWorksectionFields(Me.rtfHeaderLeft)
        Call ClearWorksectionFields(Me.rtfHeaderCentre)
        Call ClearWorksectionFields(Me.rtfHeaderRight)
    End Sub

    ''' <summary>
    ''' Replaces each of the six worksection fields in the box with a single space.
    ''' </summary>
    Private Sub ClearWorksectionFields(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        Call rtfTextBox.ReplaceField("SectionCode", " ")
        Call rtfTextBox.ReplaceField("SectionTitle", " ")
        Call rtfTextBox.ReplaceField("SectionStatus", " ")
        Call rtfTextBox.ReplaceField("SectRevDate", " ")
        Call rtfTextBox.ReplaceField("SectRevNumber", " ")
        Call rtfTextBox.ReplaceField("SectRevPurpose", " ")
    End Sub

    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint
        Try
            ' Errors from the page-number computation are ignored. The header boxes then receive
            ' the previous values, or Nothing if no computation has succeeded yet.
            Call SetPageNumbers()
        Catch ex As Exception
        End Try
        ' Substitution runs per box, and each call has its own error guard.
        Call SetPageNumberingHeaderFooterInfo(rtfHeaderLeft)
        Call SetPageNumberingHeaderFooterInfo(rtfHeaderCentre)
        Call SetPageNumberingHeaderFooterInfo(rtfHeaderRight)
    End Sub

    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format
        Call ClearWorksectionFields(Me.rtfFooterLeft)
        Call ClearWorksectionFields(Me.rtfFooterCentre)
        Call ClearWorksectionFields(Me.rtfFooterRight)
    End Sub

    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint
        Try
            ' The footer recomputes the page strings itself rather than relying on the header
            ' handler having run first.
            Call SetPageNumbers()
        Catch ex As Exception
        End Try
        'Page numbering information
        Call SetPageNumberingHeaderFooterInfo(rtfFooterLeft)
        Call SetPageNumberingHeaderFooterInfo(rtfFooterCentre)
        Call SetPageNumberingHeaderFooterInfo(rtfFooterRight)
    End Sub

    ''' <summary>
    ''' Fills the fields that do not change from page to page. Date and Time come from the clock at
    ''' the moment this runs.
    ''' </summary>
    Private Sub ReplaceSpecificationFields(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        With m_objSpecification
            rtfTextBox.ReplaceField("Project", .Title)
            rtfTextBox.ReplaceField("Date", Format(Now(), "d MMM yyyy"))
            rtfTextBox.ReplaceField("Time", Format(Now(), "h:mmtt"))
        End With
        ' The report-type label goes in before the subtitle. Each is a separate field replacement.
        Call SetReportTypeHeaderFooter(rtfTextBox)
        rtfTextBox.ReplaceField("DocumentSubtitle", m_objPrintOptions.DocumentSubtitle)
    End Sub

    ''' <summary>
    ''' Maps the print options' report type to a label. Specification gives a single space, and an
    ''' unlisted value gives an empty string. Every other label ends with a space.
    ''' </summary>
    Private Sub SetReportTypeHeaderFooter(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        Dim strReportType As String
        strReportType = ""
        Select Case m_objPrintOptions.ReportType
            Case smReportType.smSpecification
                strReportType = " "
            Case smReportType.smAAR
                strReportType = "Contract Administrator's Action Report "
            Case smReportType.smAR
                strReportType = "Main Contractor's Actions Report "
            Case smReportType.smML
                strReportType = "Maintenance Log "
            Case smReportType.smMPR
                strReportType = "Manufacturer's Product Report "
            Case smReportType.smHSC
                strReportType = "Health and Safety considerations "
        End Select
        rtfTextBox.ReplaceField("ReportType", strReportType)
    End Sub

    ''' <summary>
    ''' These fields are filled in the report header's Format rather than in the per-page handlers,
    ''' so they are replaced in the controls' text only once.
    ''' </summary>
    Private Sub ReportHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportHeader.Format
        Call ReplaceSpecificationFields(rtfHeaderLeft)
        Call ReplaceSpecificationFields(rtfHeaderCentre)
        Call ReplaceSpecificationFields(rtfHeaderRight)

        Call ReplaceSpecificationFields(rtfFooterLeft)
        Call ReplaceSpecificationFields(rtfFooterCentre)
        Call ReplaceSpecificationFields(rtfFooterRight)
    End Sub

    Private Sub SetPageNumbers()
        ' With section-specific numbering, all three strings become a single space, so the page
        ' fields print blank on the title page.
        If m_objPrintOptions.SectionSpecificPageNumbering Then
            m_strPageNumber = " "
            m_strPageTotal = " "
            m_strPageXofY = " "
        Else
            Me.m_strPageNumber = (Me.txtPageNumber.Value + m_objPrintOptions.StartPageOffset)
            Me.m_strPageTotal = m_objPrintOptions.PageTotal
            Me.m_strPageXofY = "Page " & m_strPageNumber & "  of  " & m_strPageTotal
        End If
    End Sub

    ''' <summary>
    ''' One try covers all three replacements, so a failure on PageNo or PageTotal skips the
    ''' remaining fields in that box.
    ''' </summary>
    Private Sub SetPageNumberingHeaderFooterInfo(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        Try
            'number page/total of pages
            Call rtfTextBox.ReplaceField("PageNo", m_strPageNumber)
            Call rtfTextBox.ReplaceField("PageTotal", m_strPageTotal)
            'page number x of y
            Call rtfTextBox.ReplaceField("PageXofY", m_strPageXofY)
        Catch ex As Exception
        End Try
    End Sub

End Class
