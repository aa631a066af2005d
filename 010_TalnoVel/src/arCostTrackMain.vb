''' <summary>
''' Builds a printed cost-tracking report. Each row is one construction item with its agreed cost,
''' and each progress period adds columns for the cost certified to date and the percent complete.
''' The header holds prelims and provisional-sum rows and the footer holds payment totals. The
''' constructor sets the paper, strips the "00" and "PS" entries from a cloned construction list and
''' binds that list. ReportStart then adds one 1.5-inch column of controls per period and records
''' the column edges in m_points. Detail_Format fills each row by walking m_Cons with its own
''' counter, ReportEnd draws gray vertical rules at the recorded edges on every page, and
''' GroupFooter1_Format attaches the variation and additional-payment subreports.
''' </summary>
Public Class arCostTrackMain

    Inherits DataDynamics.ActiveReports.ActiveReport
    ''' <summary>
    ''' Cursor into m_Cons used by Detail_Format. Each formatted detail row takes the item at this
    ''' position and advances it, so rows are filled in list order rather than from the data
    ''' source's own fields. It starts at 0 and is only ever incremented, so one report instance
    ''' fills its rows once.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    ''' <summary>
    ''' Source of every figure, title and list printed, held so the event handlers can read it after
    ''' construction.
    ''' </summary>
    Private m_printSSheet As CostTrackingSpreadSheet
    Private m_printSettings As clsPrintSettings
    ''' <summary>
    ''' Working list of constructions without the prelims ("00") and provisional-sums ("PS")
    ''' entries, sorted. It is both the bound data source and the list Detail_Format reads by
    ''' position.
    ''' </summary>
    Private m_Cons As quavovexList(Of Construction)
    ''' <summary>
    ''' X positions, in inches from the left margin, where ReportEnd draws vertical rules. 3 and 4
    ''' are seeded in the constructor, and ReportStart appends the right edge of each
    ''' progress-period column.
    ''' </summary>
    Private m_points As List(Of Double)

    ''' <summary>
    ''' bSuppressPrinter skips the paper size, the printer paper kind and the printer landscape
    ''' flag. The right margin and the report's own page orientation are still applied.
    ''' </summary>
    Public Sub New(ByVal objPrintSpreadSheet As CostTrackingSpreadSheet, ByVal objPSettings As clsPrintSettings, Optional ByVal bSuppressPrinter As Boolean = False)
        MyBase.New()
        InitializeReport()
        m_printSSheet = objPrintSpreadSheet
        m_printSettings = objPSettings

        m_points = New List(Of Double)
        m_points.Add(3)
        m_points.Add(4)
        '*******************************************************
        ' we now have to customise the paper size in the printer
        '*******************************************************
        Try
            ' DefaultPaperSize is switched off before the height and width are set, so the sizes
            ' from the print settings are used instead of the printer default.
            If Not bSuppressPrinter Then

                Me.PageSettings.DefaultPaperSize = False

                Me.PageSettings.PaperHeight = m_printSettings.PaperHeight
                Me.PageSettings.PaperWidth = m_printSettings.PaperWidth
            End If

            ' The right margin is fixed at 0.25 inch whatever the print settings say.
            Me.PageSettings.Margins.Right = 0.25

            Try
                If Not bSuppressPrinter Then

                    ' Any paper name other than "A4" selects A3 on the printer. If setting the
                    ' printer's paper kind throws, the report falls back to the default paper size
                    ' rather than stopping.
                    If m_printSettings.PapeName = "A4" Then
                        MyBase.Document.Printer.PaperKind = System.Drawing.Printing.PaperKind.A4
                    Else
                        MyBase.Document.Printer.PaperKind = System.Drawing.Printing.PaperKind.A3
                    End If
                End If
            Catch ex As System.Exception
                Me.PageSettings.DefaultPaperSize = True
            End Try

            ' Only the printer's landscape flag depends on bSuppressPrinter; page orientation is
            ' set either way. The outer Catch swallows any failure here, leaving whatever page
            ' settings were already applied.
            If Not m_printSettings.PaperIsPortrait Then
                Me.PageSettings.Orientation = DataDynamics.ActiveReports.Document.PageOrientation.Landscape
                If Not bSuppressPrinter Then
                    Document.Printer.Landscape = True
                End If
            End If
        Catch ex As System.Exception
        End Try
        m_Cons = New quavovexList(Of Construction)
        ' The removals below act on the list returned by Clone, not on
        ' objPrintSpreadSheet.Constructions itself. The New list on the line above is replaced at
        ' once.
        m_Cons = objPrintSpreadSheet.Constructions.Clone()
        Dim OCS As Construction
        ' The "00" entry supplies the prelims total in the header. It is read here, before the
        ' removals below drop it from the bound rows. Its per-period figures come separately from
        ' the "00_<period>" progress details in ReportStart.
        OCS = m_Cons.Item("00")
        ' remove The Original Contract Sums
        rtbPrelimsTotal.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(OCS.AgreedCost))
        rtbPSTotal.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(objPrintSpreadSheet.ProvisionalSumsContractCost))

        ' Prelims and provisional sums are printed as fixed header rows, so they are taken out
        ' before sorting and binding. The count in the "Constructions (n)" heading therefore
        ' excludes them: 12 entries including both keys show as 10.
        m_Cons.Remove("PS")
        m_Cons.Remove("00")
        m_Cons.Sort()
        rtbCons.RTF = m_printSettings.rtfReportString("Constructions (" & m_Cons.Count & ")", Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left)
        rtbPlmsTitle.RTF = m_printSettings.rtfReportString("Prelims (excl prov sums)", Drawing.FontStyle.Regular, clsPrintSettings.FontAlign.Left)
        rtbProvSumsTitle.RTF = m_printSettings.rtfReportString("Provisional sums", Drawing.FontStyle.Regular, clsPrintSettings.FontAlign.Left)
        rtbTenderTotalOCS.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnTenderSum()), Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Right)
        rtbOCSTitle.RTF = m_printSettings.rtfReportString("Original contract sum", Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left, Color.Black)

        ' Binding the list makes the engine produce one Detail section per entry. The values
        ' themselves are written by Detail_Format from m_Cons using m_intCurrent.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_Cons)

        rtbTitle.RTF = m_printSettings.rtfReportString(objPrintSpreadSheet.Title, 12, Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left, Color.Black)
        rtbItem.RTF = m_printSettings.rtfReportString("Item", Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left)
        rtbAmmCertTitle.RTF = m_printSettings.rtfReportString("Amount certified to date", Drawing.FontStyle.Regular, clsPrintSettings.FontAlign.Left)
        ' The font size is the configured size plus 2, matching the per-period amount-to-pay
        ' figures added to the report footer in ReportStart.
        rtbPPTotalTitle.RTF = m_printSettings.rtfReportString("Total for progress period", m_printSettings.FontSize + 2, Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left, Color.Black)
        rtbTotalTitle.RTF = m_printSettings.rtfReportString("Total", Drawing.FontStyle.Regular, clsPrintSettings.FontAlign.Left)

        '****************************************************
        ' SpecProj 2.2 reports
        ' add in additional payments if needed
        '****************************************************
        If m_printSSheet.AdditionalPayments.Count > 0 Then
            ' GroupFooter1 holds both subreports and is made visible when either list has entries.
            ' Each subreport is made visible only for its own list, and GroupFooter1_Format later
            ' attaches the report it renders.
            GroupFooter1.Visible = True
            srAditionalPayment.Visible = True
        End If
        If m_printSSheet.Variations.Count > 0 Then
            GroupFooter1.Visible = True
            srInstruction.Visible = True
        End If
        '****************************************************
        ' Specifier mode , is not supposed to show prelims
        '****************************************************
        If m_printSSheet.isSpecifierSpreadSheet Then
            ' Specifier spreadsheets use GroupHeader3, which carries only an Item caption, instead
            ' of GroupHeader1 with its prelims and provisional-sum rows. ReportStart places the
            ' per-period header controls in whichever of the two is in use.
            rtbSpecItem.RTF = m_printSettings.rtfReportString("Item", Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left)
            GroupHeader1.Visible = False
            GroupHeader3.Visible = True
        Else
            GroupHeader1.Visible = True
            GroupHeader3.Visible = False
        End If
    End Sub

#Region " ActiveReports Designer generated code "

    ''' <summary>
    ''' Sections are declared WithEvents so the Format handlers below can attach with Handles. They
    ''' stay Nothing until InitializeReport assigns them from the loaded layout.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing

    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing

    Private WithEvents GroupHeader3 As DataDynamics.ActiveReports.GroupHeader = Nothing

    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing

    Private WithEvents GroupFooter3 As DataDynamics.ActiveReports.GroupFooter = Nothing

    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing

    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing

    ' NOTE: This procedure is required by the Designer
    Public Sub InitializeReport()

        ' Loads the layout from the embedded resource, then looks up sections by name and controls
        ' by their position in each section. Reordering controls in the layout file changes which
        ' field each index returns, so these positions must match the file.
        LoadLayout(Me.GetType, "TalnoVel.arCostTrackMain.rpx")

        ReportHeader = Sections("ReportHeader")

        GroupHeader1 = Sections("GroupHeader1")

        GroupHeader3 = Sections("GroupHeader3")

        Detail = Sections("Detail")

        GroupFooter3 = Sections("GroupFooter3")

        GroupFooter1 = Sections("GroupFooter1")

        ReportFooter = Sections("ReportFooter")

        rtbTitle = Me.ReportHeader.Controls(0)
        rtbPrelimsTotal = Me.GroupHeader1.Controls(0)
        rtbCons = Me.GroupHeader1.Controls(1)
        rtbPSTotal = Me.GroupHeader1.Controls(2)
        rtbItem = Me.GroupHeader1.Controls(3)
        rtbPlmsTitle = Me.GroupHeader1.Controls(4)
        rtbProvSumsTitle = Me.GroupHeader1.Controls(5)
        lnPlm = Me.GroupHeader1.Controls(6)
        lnPS = Me.GroupHeader1.Controls(7)
        rtbSpecItem = Me.GroupHeader3.Controls(0)
        rtbTenderTotal = Me.Detail.Controls(0)
        rtbNum = Me.Detail.Controls(1)
        rtbConsTitle = Me.Detail.Controls(2)
        lnDetail = Me.Detail.Controls(3)
        rtbTenderTotalOCS = Me.GroupFooter3.Controls(0)
        rtbOCSTitle = Me.GroupFooter3.Controls(1)
        ' Line here is the report's own field declared below, not the type.
        Me.Line = Me.GroupFooter3.Controls(2)
        srInstruction = Me.GroupFooter1.Controls(0)
        srAditionalPayment = Me.GroupFooter1.Controls(1)
        rtbPPTotalTitle = Me.ReportFooter.Controls(0)
        rtbTotalTitle = Me.ReportFooter.Controls(1)
        rtbAmmCertTitle = Me.ReportFooter.Controls(2)
        lnTot1 = Me.ReportFooter.Controls(3)
        lnTot2 = Me.ReportFooter.Controls(4)
        lnTot3 = Me.ReportFooter.Controls(5)


    End Sub

#End Region

    ''' <summary>
    ''' These are the controls bound by position in InitializeReport. The per-period cells are not
    ''' declared here; ReportStart adds them at run time and they are found by name.
    ''' </summary>
    Private rtbTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbPrelimsTotal As DataDynamics.ActiveReports.RichTextBox
    Private rtbCons As DataDynamics.ActiveReports.RichTextBox
    Private rtbPSTotal As DataDynamics.ActiveReports.RichTextBox
    Private rtbItem As DataDynamics.ActiveReports.RichTextBox
    Private rtbPlmsTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbProvSumsTitle As DataDynamics.ActiveReports.RichTextBox
    Private lnPlm As DataDynamics.ActiveReports.Line
    Private lnPS As DataDynamics.ActiveReports.Line
    Private rtbSpecItem As DataDynamics.ActiveReports.RichTextBox
    Private rtbTenderTotal As DataDynamics.ActiveReports.RichTextBox
    Private rtbNum As DataDynamics.ActiveReports.RichTextBox
    Private rtbConsTitle As DataDynamics.ActiveReports.RichTextBox
    Private lnDetail As DataDynamics.ActiveReports.Line
    Private rtbTenderTotalOCS As DataDynamics.ActiveReports.RichTextBox
    Private rtbOCSTitle As DataDynamics.ActiveReports.RichTextBox
    Private Line As DataDynamics.ActiveReports.Line
    Private srInstruction As DataDynamics.ActiveReports.SubReport
    Private srAditionalPayment As DataDynamics.ActiveReports.SubReport
    Private rtbPPTotalTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbTotalTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbAmmCertTitle As DataDynamics.ActiveReports.RichTextBox
    Private lnTot1 As DataDynamics.ActiveReports.Line
    Private lnTot2 As DataDynamics.ActiveReports.Line
    Private lnTot3 As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Runs once per bound row. Because m_Cons is both the data source and the list read here, the
    ''' counter keeps row n paired with item n. The guard leaves the controls unwritten if Format
    ''' fires more often than there are items.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Dim CC As Construction
        Dim PD As ProgressDetail
        If m_intCurrent < m_Cons.Count Then
            CC = m_Cons.Item(m_intCurrent)
            m_intCurrent += 1
            ' Specifier sheets number rows by VisibleKey, others by Index.
            If m_printSSheet.isSpecifierSpreadSheet Then
                rtbNum.RTF = m_printSettings.rtfReportString(CC.VisibleKey)
            Else
                rtbNum.RTF = m_printSettings.rtfReportString(CC.Index)
            End If

            rtbConsTitle.RTF = m_printSettings.rtfReportString(CC.Title, Drawing.FontStyle.Regular, clsPrintSettings.FontAlign.Left)
            ' The width is the print width less 0.038 inch (0.063 minus 0.025), the same formula
            ' ReportStart uses for the header and footer rules.
            lnDetail.Width = Me.PrintWidth - 0.063 + 0.025

            rtbTenderTotal.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(CC.AgreedCost))
            ' A value of 0 fills every period column. Any other value fills only that period,
            ' whose controls are then the only period controls ReportStart created.
            If My.Settings.Print_SelectedPP = 0 Then
                For Each PP As ProgressPeriod In m_printSSheet.ProgressPeriods
                    ' Progress details are keyed by construction index and period index joined
                    ' with an underscore, so construction "7" in period 3 looks up "7_3". When no
                    ' detail exists, that period's cells are not written for this row.
                    PD = m_printSSheet.ProgressDetails(CC.Index & "_" & PP.Index)
                    If Not PD Is Nothing Then
                        ' Cells are found by name, "dtPP" and "dtPPpcent" plus the period index,
                        ' so these names must match the ones ReportStart gives the controls.
                        CType(Detail.Controls("dtPP" & PP.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(PD.CostToDate))
                        CType(Detail.Controls("dtPPpcent" & PP.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, CC.Index, PP.Index, False, False))
                    End If
                Next
            Else
                ' Print_SelectedPP is joined into the key as its string form, the same form
                ' ReportStart uses to look the period up.
                PD = m_printSSheet.ProgressDetails(CC.Index & "_" & My.Settings.Print_SelectedPP)
                If Not PD Is Nothing Then
                    CType(Detail.Controls("dtPP" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(PD.CostToDate))
                    CType(Detail.Controls("dtPPpcent" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, CC.Index, My.Settings.Print_SelectedPP, False, False))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after all pages are laid out and draws straight onto each rendered page, so the rules
    ''' span the body however many rows a page holds. Each x in m_points is offset by the left
    ''' margin plus 0.025 inch; with a 0.5-inch margin, the first rule sits at 3.525 inches.
    ''' </summary>
    Private Sub arCostTrackMain_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportEnd
        Dim dblOffSet As Double
        dblOffSet = Me.PageSettings.Margins.Left + 0.025
        Dim y As Double
        For Each PG As DataDynamics.ActiveReports.Document.Page In Me.Document.Pages
            PG.ForeColor = Color.Gray
            ' Only the first page carries the report header, so there the rules start below it;
            ' later pages start at the top margin. All rules run down to the bottom margin.
            If Me.Document.Pages.IndexOf(PG) = 0 Then
                y = Me.PageSettings.Margins.Top + ReportHeader.Height
            Else
                y = Me.PageSettings.Margins.Top
            End If

            For Each dblLine As Double In m_points
                PG.DrawLine(dblLine + dblOffSet, y, dblLine + dblOffSet, PG.Height - PG.Margins.Bottom)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds the per-period columns before any section is formatted. That order is why
    ''' Detail_Format can find the "dtPP" cells by name and why ReportEnd sees every column edge in
    ''' m_points.
    ''' </summary>
    Private Sub arCostTrackMain_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportStart

        Try

            ' The paper size is set again here, in its own Try, regardless of the constructor's
            ' bSuppressPrinter flag.
            Me.PageSettings.PaperHeight = m_printSettings.PaperHeight
            Me.PageSettings.PaperWidth = m_printSettings.PaperWidth
        Catch ex As System.Exception
        End Try
        Dim dblLeft As Double
        Dim rtbPP As DataDynamics.ActiveReports.RichTextBox
        Dim I As Integer
        ' Period columns start at 4 inches, the last rule seeded in m_points. Each column is 1.5
        ' inches wide: a 1-inch amount at dblLeft and a 0.45-inch percentage at dblLeft + 1.
        dblLeft = 4
        ' hard coded
        ' OCS summary
        ' Pp details
        If My.Settings.Print_SelectedPP = 0 Then
            I = -1
            For Each PP As ProgressPeriod In m_printSSheet.ProgressPeriods
                ' The period title spans the full 1.5-inch column and goes into whichever group
                ' header is in use.
                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Name = "PP" & PP.Index
                rtbPP.Width = 1.5
                rtbPP.RTF = m_printSettings.rtfReportString(PP.Title, Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Centre)
                rtbPP.Location = New PointF(dblLeft, 0.063)
                rtbPP.Height = 0.2
                If m_printSSheet.isSpecifierSpreadSheet Then
                    GroupHeader3.Controls.Add(rtbPP)
                Else
                    GroupHeader1.Controls.Add(rtbPP)
                End If

                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Location = New PointF(dblLeft, 0.063)
                rtbPP.Width = 1
                rtbPP.Height = 0.2
                rtbPP.Name = "dtPP" & PP.Index
                Me.Detail.Controls.Add(rtbPP)

                ' Starts at "0%" so a row with no progress detail for this period still shows a
                ' percentage.
                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Height = 0.2
                rtbPP.Width = 0.45
                rtbPP.Location = New PointF(dblLeft + 1, 0.063)
                rtbPP.Text = "0%"
                rtbPP.Name = "dtPPpcent" & PP.Index
                Me.Detail.Controls.Add(rtbPP)

                ' Prelims line in group header 1
                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                ' The prelims row (y 0.438) and provisional-sums row (y 0.688) take their amounts
                ' from the "00_<period>" and "PS_<period>" progress details and their percentages
                ' from the "00" and "PS" items. These figures are therefore set once per report,
                ' not per row.
                rtbPP.Name = "dtPPplms" & PP.Index
                rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ProgressDetails.Item("00" & "_" & PP.Index).CostToDate))
                rtbPP.Location = New PointF(dblLeft, 0.438)
                rtbPP.Width = 1
                rtbPP.Height = 0.2

                If m_printSSheet.isSpecifierSpreadSheet Then
                    GroupHeader3.Controls.Add(rtbPP)
                Else
                    GroupHeader1.Controls.Add(rtbPP)
                End If

                ' prelim %
                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Name = "dtPPplmsPcent" & PP.Index
                rtbPP.RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, "00", PP.Index, False, False))
                rtbPP.Location = New PointF(dblLeft + 1, 0.438)
                rtbPP.Width = 0.45
                rtbPP.Height = 0.2
                If m_printSSheet.isSpecifierSpreadSheet Then
                    GroupHeader3.Controls.Add(rtbPP)
                Else
                    GroupHeader1.Controls.Add(rtbPP)
                End If

                'prov sum  line in group header 1
                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Name = "dtPPps" & PP.Index
                rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ProgressDetails.Item("PS" & "_" & PP.Index).CostToDate))


                rtbPP.Location = New PointF(dblLeft, 0.688)
                rtbPP.Width = 1
                rtbPP.Height = 0.2
                If m_printSSheet.isSpecifierSpreadSheet Then
                    GroupHeader3.Controls.Add(rtbPP)
                Else
                    GroupHeader1.Controls.Add(rtbPP)
                End If
                ' prov sum %
                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Name = "dtPPpsPcent" & PP.Index
                rtbPP.RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, "PS", PP.Index, False, False))
                rtbPP.Location = New PointF(dblLeft + 1, 0.688)
                rtbPP.Width = 0.45
                rtbPP.Height = 0.2
                If m_printSSheet.isSpecifierSpreadSheet Then
                    GroupHeader3.Controls.Add(rtbPP)
                Else
                    GroupHeader1.Controls.Add(rtbPP)
                End If

                ' cost to date
                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Name = "dtPPactd" & PP.Index
                ' Each period gets three footer rows, each 1.45 inches wide under its column:
                ' certified cost to date at y 0.063, amount to pay at 0.313 and total for work
                ' completed at 0.563.
                rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnCertifiedCostToDate(PP.Index)))
                rtbPP.Location = New PointF(dblLeft, 0.063)
                rtbPP.Width = 1.45
                rtbPP.Height = 0.2
                Me.ReportFooter.Controls.Add(rtbPP)
                ' Payment summary part

                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Name = "dtPPtpp" & PP.Index
                rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnAmountToPayThisProgressPeriod(PP.Index)), m_printSettings.FontSize + 2, Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Right, Color.Black)
                rtbPP.Location = New PointF(dblLeft, 0.313)
                rtbPP.Width = 1.45
                rtbPP.Height = 0.2
                Me.ReportFooter.Controls.Add(rtbPP)

                rtbPP = New DataDynamics.ActiveReports.RichTextBox
                rtbPP.Name = "dtPPft" & PP.Index
                rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnTotalCostForWorkCompleted(PP.Index)))
                rtbPP.Location = New PointF(dblLeft, 0.563)
                rtbPP.Width = 1.45
                rtbPP.Height = 0.2
                Me.ReportFooter.Controls.Add(rtbPP)
                dblLeft += 1.5
                ' The column's right edge is recorded before any page gap is added, so ReportEnd
                ' draws the rule at the column edge and the gap lies to its right.
                m_points.Add(dblLeft)

                'if paper is PORTRAIT A4 then we can fit 5 pps per page
                If (m_printSettings.PaperIsPortrait) AndAlso (m_printSettings.PapeName = "A4") Then

                    If dblLeft = 7 Then
                        'this is the last pp that can be printed in this page
                        dblLeft += 0.2
                        I = 0
                    End If

                    If I > -1 Then
                        I += 1
                        If I = 5 Then
                            dblLeft += 0.2
                            I = 0
                        End If
                    End If
                End If

                'if paper is LANDSCAPE A4 OR PORTRAIT A3 then we can fit 8 pps per page
                If ((Not m_printSettings.PaperIsPortrait) AndAlso (m_printSettings.PapeName = "A4")) OrElse ((m_printSettings.PaperIsPortrait) AndAlso (m_printSettings.PapeName = "A3")) Then

                    If dblLeft = 10 Then
                        'this is the last pp that can be printed in this page
                        dblLeft += 0.6
                        I = 0
                    End If

                    If I > -1 Then
                        I += 1
                        If I = 8 Then
                            dblLeft += 0.8
                            I = 0
                        End If
                    End If
                End If

                'if paper is LANDSCAPE A3 then we can fit 11 pps per page
                If Not m_printSettings.PaperIsPortrait AndAlso (m_printSettings.PapeName = "A3") Then

                    If dblLeft = 14.5 Then
                        'this is the last pp that can be printed in this page
                        dblLeft += 1
                        I = 0
                    End If

                    If I > -1 Then
                        I += 1
                        If I = 11 Then
                            dblLeft += 1
                            I = 0
                        End If
                    End If
                End If

            Next
        Else
            ' A single selected period gets one column from 4 to 5.5 inches, with the same
            ' controls and names as in the loop and no page-gap handling.
            Dim PP As ProgressPeriod
            ' The period is looked up by the setting's string form, so it must match a key in
            ' ProgressPeriods.
            PP = m_printSSheet.ProgressPeriods.Item(My.Settings.Print_SelectedPP.ToString)
            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "PP" & PP.Index
            rtbPP.Width = 1.5
            rtbPP.RTF = m_printSettings.rtfReportString(PP.Title, Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Centre)
            rtbPP.Location = New PointF(dblLeft, 0.063)
            rtbPP.Height = 0.2
            If m_printSSheet.isSpecifierSpreadSheet Then
                GroupHeader3.Controls.Add(rtbPP)
            Else
                GroupHeader1.Controls.Add(rtbPP)
            End If

            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Location = New PointF(dblLeft, 0.063)
            rtbPP.Width = 1
            rtbPP.Height = 0.2
            rtbPP.Name = "dtPP" & PP.Index
            Me.Detail.Controls.Add(rtbPP)

            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Height = 0.2
            rtbPP.Width = 0.45
            rtbPP.Location = New PointF(dblLeft + 1, 0.063)
            rtbPP.Text = "0%"
            rtbPP.Name = "dtPPpcent" & PP.Index
            Me.Detail.Controls.Add(rtbPP)

            ' Prelims line in group header 1
            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "dtPPplms" & PP.Index
            rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ProgressDetails.Item("00" & "_" & PP.Index).CostToDate))
            rtbPP.Location = New PointF(dblLeft, 0.438)
            rtbPP.Width = 1
            rtbPP.Height = 0.2
            If m_printSSheet.isSpecifierSpreadSheet Then
                GroupHeader3.Controls.Add(rtbPP)
            Else
                GroupHeader1.Controls.Add(rtbPP)
            End If

            ' prelim %
            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "dtPPplmsPcent" & PP.Index
            rtbPP.RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, "00", PP.Index, False, False))
            rtbPP.Location = New PointF(dblLeft + 1, 0.438)
            rtbPP.Width = 0.45
            rtbPP.Height = 0.2
            If m_printSSheet.isSpecifierSpreadSheet Then
                GroupHeader3.Controls.Add(rtbPP)
            Else
                GroupHeader1.Controls.Add(rtbPP)
            End If

            'prov sum  line in group header 1
            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "dtPPps" & PP.Index
            rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ProgressDetails.Item("PS" & "_" & PP.Index).CostToDate))


            rtbPP.Location = New PointF(dblLeft, 0.688)
            rtbPP.Width = 1
            rtbPP.Height = 0.2
            If m_printSSheet.isSpecifierSpreadSheet Then
                GroupHeader3.Controls.Add(rtbPP)
            Else
                GroupHeader1.Controls.Add(rtbPP)
            End If
            ' prov sum %
            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "dtPPpsPcent" & PP.Index
            rtbPP.RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, "PS", PP.Index, False, False))
            rtbPP.Location = New PointF(dblLeft + 1, 0.688)
            rtbPP.Width = 0.45
            rtbPP.Height = 0.2
            If m_printSSheet.isSpecifierSpreadSheet Then
                GroupHeader3.Controls.Add(rtbPP)
            Else
                GroupHeader1.Controls.Add(rtbPP)
            End If

            ' cost to date
            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "dtPPactd" & PP.Index
            rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnCertifiedCostToDate(PP.Index)))
            rtbPP.Location = New PointF(dblLeft, 0.063)
            rtbPP.Width = 1.45
            rtbPP.Height = 0.2
            Me.ReportFooter.Controls.Add(rtbPP)
            ' Payment summary part

            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "dtPPtpp" & PP.Index
            rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnAmountToPayThisProgressPeriod(PP.Index)), m_printSettings.FontSize + 2, Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Right, Color.Black)
            rtbPP.Location = New PointF(dblLeft, 0.313)
            rtbPP.Width = 1.45
            rtbPP.Height = 0.2
            Me.ReportFooter.Controls.Add(rtbPP)

            rtbPP = New DataDynamics.ActiveReports.RichTextBox
            rtbPP.Name = "dtPPft" & PP.Index
            rtbPP.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnTotalCostForWorkCompleted(PP.Index)))
            rtbPP.Location = New PointF(dblLeft, 0.563)
            rtbPP.Width = 1.45
            rtbPP.Height = 0.2
            Me.ReportFooter.Controls.Add(rtbPP)
            dblLeft += 1.5
            m_points.Add(dblLeft)

        End If


        ' The print width ends at the last column edge plus any gaps. Three periods on paper with
        ' no gap rule give 4 + 3 × 1.5 = 8.5 inches.
        PrintWidth = dblLeft

        ' The subreports and horizontal rules are stretched to the computed width only here, after
        ' every column exists, because the width is not known before the loop.
        srAditionalPayment.Width = Me.PrintWidth
        srInstruction.Width = Me.PrintWidth

        Me.lnTot1.Width = Me.PrintWidth - 0.063 + 0.025
        Me.lnTot2.Width = Me.PrintWidth - 0.063 + 0.025
        Me.lnTot3.Width = Me.PrintWidth - 0.063 + 0.025


        lnPS.Width = Me.PrintWidth - 0.063 + 0.025
        lnPlm.Width = Me.PrintWidth - 0.063 + 0.025

    End Sub
    Private Sub AddPPControls()

    End Sub

    ''' <summary>
    ''' Attaches a new subreport instance each time the footer is formatted. The instructions
    ''' subreport's last argument is True only when srAditionalPayment.Visible is False, which is
    ''' when there are no additional payments.
    ''' </summary>
    Private Sub GroupFooter1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupFooter1.Format
        '****************************************************
        ' SpecProj 2.2 reports
        ' add in additional payments if needed
        '****************************************************
        If m_printSSheet.Variations.Count > 0 Then

            Me.srInstruction.Report = New arAdditionalItems(Me.m_printSSheet, m_printSettings, True, Not srAditionalPayment.Visible)
        End If

        If m_printSSheet.AdditionalPayments.Count > 0 Then

            Me.srAditionalPayment.Report = New arAdditionalItems(Me.m_printSSheet, m_printSettings, False, True)
        End If


    End Sub

End Class
