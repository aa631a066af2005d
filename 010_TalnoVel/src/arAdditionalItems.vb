''' <summary>
''' Builds an ActiveReports section that lists either instruction items (variations) or additional
''' payments from a cost-tracking spreadsheet, one detail row per item, showing its agreed cost and
''' its cost to date and percentage complete for each progress period. The constructor loads the
''' layout, fills the header and optional footer, and binds the chosen list as the data source.
''' ReportStart then adds a header label and two detail boxes for every progress period, or only for
''' the selected one, and sets the print width. Detail_Format fills each row by reading the list at
''' its own cursor and finding those boxes by name, so ReportStart must run before any row is
''' formatted.
''' </summary>
Public Class arAdditionalItems
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Row cursor into the bound list; Detail_Format reads the item at this position rather than
    ''' the data source's current record and advances it by one per row, so rows print in list
    ''' order.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_printSSheet As CostTrackingSpreadSheet
    Private m_printSettings As clsPrintSettings
    ''' <summary>
    ''' Set once in the constructor; it picks both which list Detail_Format reads and whether
    ''' progress lookups use the item's Key or its Index.
    ''' </summary>
    Private m_boolIsVariations As Boolean
    ''' <summary>
    ''' InitializeReport must run first, because it assigns the section and control fields that the
    ''' rest of the constructor writes to; before that call they are Nothing.
    ''' </summary>
    Public Sub New(ByVal objPrintSpreadSheet As CostTrackingSpreadSheet, ByVal objPSettings As clsPrintSettings, ByVal bIsInstructionItem As Boolean, ByVal bDisplayTotal As Boolean)
        InitializeReport()
        m_printSSheet = objPrintSpreadSheet
        m_printSettings = objPSettings

        ' The footer is only switched on here; when bDisplayTotal is False, its visibility is left
        ' as the layout file sets it.
        If bDisplayTotal Then
            Me.GroupFooter1.Visible = True
            ' The spreadsheet formats the contract sum as text, print settings wrap it as bold
            ' RTF, and the box is then right-aligned.
            rtbTenderTotalRECS.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(m_printSSheet.ReturnContractSum()), Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left)
            rtbTenderTotalRECS.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right

            rtbREConSumLabel.RTF = m_printSettings.rtfReportString("Revised estimate contract sum", Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left, Drawing.Color.Black)
        End If

        If bIsInstructionItem Then
            ' The count replaces "%1"; for example, four variations give "Instruction items (4)".
            rtbSectionTitle.RTF = m_printSettings.rtfReportString("Instruction items (%1)".Replace("%1", m_printSSheet.Variations.Count), Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left)
            m_boolIsVariations = True
            ' The data source is built over the same list that Detail_Format indexes, so the list
            ' length drives how many detail rows are formatted.
            Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_printSSheet.Variations)
        Else
            rtbSectionTitle.RTF = m_printSettings.rtfReportString("Addional payments (%1)".Replace("%1", m_printSSheet.AdditionalPayments.Count), Drawing.FontStyle.Bold, clsPrintSettings.FontAlign.Left)
            m_boolIsVariations = False
            Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_printSSheet.AdditionalPayments)
        End If
    End Sub

    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private rtbSectionTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbAITitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbTenderTotal As DataDynamics.ActiveReports.RichTextBox
    Private lnDetail As DataDynamics.ActiveReports.Line
    Private rtbTenderTotalRECS As DataDynamics.ActiveReports.RichTextBox
    Private rtbREConSumLabel As DataDynamics.ActiveReports.RichTextBox
    Private Line As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Controls are fetched by their position within each section, so the order of controls in the
    ''' embedded layout must match these indices or the casts fail or bind the wrong box.
    ''' </summary>
    Public Sub InitializeReport()
        Me.LoadLayout(Me.[GetType](), "TalnoVel.arAdditionalItems.rpx")
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.rtbSectionTitle = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbAITitle = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbTenderTotal = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.lnDetail = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Line)
        Me.rtbTenderTotalRECS = CType(Me.GroupFooter1.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbREConSumLabel = CType(Me.GroupFooter1.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.Line = CType(Me.GroupFooter1.Controls(2), DataDynamics.ActiveReports.Line)
    End Sub

    ''' <summary>
    ''' Runs once per detail row; when the cursor has already reached the end of the list the row is
    ''' left as it was, for example on a fourth call with three variations.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        If m_boolIsVariations Then
            If m_intCurrent >= m_printSSheet.Variations.Count - 0 Then
                Exit Sub
            End If
            Dim tempVariation As Variation = m_printSSheet.Variations(m_intCurrent)
            Me.rtbAITitle.RTF = m_printSettings.rtfReportString(tempVariation.Title, Drawing.FontStyle.Regular, clsPrintSettings.FontAlign.Left)
            ' Only negative agreed costs print in red; zero and positive amounts use the default
            ' colour.
            If tempVariation.AgreedCost < 0 Then
                Me.rtbTenderTotal.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(tempVariation.AgreedCost), Drawing.Color.Red)
            Else
                Me.rtbTenderTotal.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(tempVariation.AgreedCost))
            End If
            Me.rtbTenderTotal.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right

            ' The cursor is advanced before the progress columns are filled, which is harmless
            ' because the current item is already held in tempVariation.
            m_intCurrent += 1

            ' A setting of zero means every progress period has columns; any other value is the
            ' single period whose columns ReportStart created.
            If My.Settings.Print_SelectedPP = 0 Then
                For Each progPeriod As ProgressPeriod In m_printSSheet.ProgressPeriods
                    ' Progress records are keyed by item key, underscore and period index; for
                    ' example, key "V2" in period 3 looks up "V2_3". With no record, both boxes
                    ' show zero.
                    Dim progDetail As ProgressDetail = m_printSSheet.ProgressDetails(tempVariation.Key & "_" & progPeriod.Index)
                    If Not progDetail Is Nothing Then
                        ' The names "dtPP" and "dtPPpcent" plus the period index must match the
                        ' names ReportStart gave the boxes it added.
                        CType(Me.Detail.Controls("dtPP" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(progDetail.CostToDate))
                        ' Percentage comes from the spreadsheet with the item type Variation; the
                        ' two False flags are passed through unchanged.
                        CType(Me.Detail.Controls("dtPPpcent" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Variation, tempVariation.Key, progPeriod.Index, False, False))
                    Else
                        CType(Me.Detail.Controls("dtPP" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(0))
                        CType(Me.Detail.Controls("dtPPpcent" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(0)
                    End If
                Next
            Else
                ' Same lookup as the loop above, but built from the setting value, so only the one
                ' column created in ReportStart is filled.
                Dim progDetail As ProgressDetail = m_printSSheet.ProgressDetails(tempVariation.Key & "_" & My.Settings.Print_SelectedPP)
                If Not progDetail Is Nothing Then
                    CType(Me.Detail.Controls("dtPP" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(progDetail.CostToDate))
                    CType(Me.Detail.Controls("dtPPpcent" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Variation, tempVariation.Key, My.Settings.Print_SelectedPP, False, False))
                Else
                    CType(Me.Detail.Controls("dtPP" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(0))
                    CType(Me.Detail.Controls("dtPPpcent" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(0)
                End If
            End If
        Else
            ' Same end-of-list guard as above, applied to the additional-payments list.
            If m_intCurrent >= m_printSSheet.AdditionalPayments.Count - 0 Then
                Exit Sub
            End If
            ' Additional payments build their progress key from Index rather than Key.
            Dim tempConstruction As Construction = m_printSSheet.AdditionalPayments(m_intCurrent)
            Me.rtbAITitle.RTF = m_printSettings.rtfReportString(tempConstruction.Title, Drawing.FontStyle.Regular, clsPrintSettings.FontAlign.Left)
            ' Negative agreed payments are also printed in red.
            If tempConstruction.AgreedCost < 0 Then
                Me.rtbTenderTotal.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(tempConstruction.AgreedCost), Drawing.Color.Red)
            Else
                Me.rtbTenderTotal.RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(tempConstruction.AgreedCost))
            End If
            Me.rtbTenderTotal.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right

            m_intCurrent += 1

            If My.Settings.Print_SelectedPP = 0 Then
                For Each progPeriod As ProgressPeriod In m_printSSheet.ProgressPeriods
                    Dim progDetail As ProgressDetail = m_printSSheet.ProgressDetails(tempConstruction.Index & "_" & progPeriod.Index)
                    If Not progDetail Is Nothing Then
                        CType(Me.Detail.Controls("dtPP" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(progDetail.CostToDate))
                        ' Percentage is requested with the AdditionalPayment item type and the
                        ' item's Index, matching how the progress key is built.
                        CType(Me.Detail.Controls("dtPPpcent" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.AdditionalPayment, tempConstruction.Index, progPeriod.Index, False, False))
                    Else
                        CType(Me.Detail.Controls("dtPP" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(0))
                        CType(Me.Detail.Controls("dtPPpcent" & progPeriod.Index), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(0)
                    End If
                Next
            Else
                ' The single-period lookup likewise joins Index with the setting value, so it
                ' matches the key form used in the loop above.
                Dim progDetail As ProgressDetail = m_printSSheet.ProgressDetails(tempConstruction.Index & "_" & My.Settings.Print_SelectedPP)
                If Not progDetail Is Nothing Then
                    CType(Me.Detail.Controls("dtPP" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(progDetail.CostToDate))
                    CType(Me.Detail.Controls("dtPPpcent" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(m_printSSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.AdditionalPayment, tempConstruction.Index, My.Settings.Print_SelectedPP, False, False))
                Else
                    CType(Me.Detail.Controls("dtPP" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_printSSheet.ReturnFormatedNumberForPrinting(0))
                    CType(Me.Detail.Controls("dtPPpcent" & My.Settings.Print_SelectedPP), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfPercentageString(0)
                End If
            End If
        End If
        Me.lnDetail.Width = CType(Me.PrintWidth - 0.5 + 0.025, Single)
    End Sub

    ''' <summary>
    ''' Adds columns at run time before any section is formatted. Each period takes 1.5 units from a
    ''' start of 4.0: a 1.0-wide cost box, then a 0.45-wide percentage box at +1. For example, three
    ''' periods sit at 4.0, 5.5 and 7.0, ending at 8.5.
    ''' </summary>
    Private Sub arAdditionalItems_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportStart
        Dim dblLeft As Double = 4.0

        If My.Settings.Print_SelectedPP = 0 Then
            For Each progPeriod As ProgressPeriod In m_printSSheet.ProgressPeriods
                Dim rtbProgPeriod As New DataDynamics.ActiveReports.RichTextBox
                ' Header labels are named "PP" plus the index; only the data box names are looked
                ' up later in Detail_Format.
                rtbProgPeriod.Name = "PP" & progPeriod.Index
                rtbProgPeriod.RTF = m_printSettings.rtfReportString(progPeriod.Title)
                rtbProgPeriod.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                rtbProgPeriod.Font = m_printSettings.reportFont
                rtbProgPeriod.Location = New PointF(dblLeft, 0.063)
                rtbProgPeriod.Width = 1
                rtbProgPeriod.Height = 0.2
                Me.GroupHeader1.Controls.Add(rtbProgPeriod)

                Dim rtbDataProgPeriod As New DataDynamics.ActiveReports.RichTextBox
                rtbDataProgPeriod.Location = New PointF(dblLeft, 0.063)
                rtbDataProgPeriod.Width = 1
                rtbDataProgPeriod.Height = 0.2
                rtbDataProgPeriod.Name = "dtPP" & progPeriod.Index
                Me.Detail.Controls.Add(rtbDataProgPeriod)

                ' The percentage box sits directly to the right of the cost box in the same row,
                ' leaving a 0.05 gap before the next period's column.
                Dim rtbDataProgPeriodPercent As New DataDynamics.ActiveReports.RichTextBox
                rtbDataProgPeriodPercent.Height = 0.2
                rtbDataProgPeriodPercent.Width = 0.45
                rtbDataProgPeriodPercent.Location = New PointF(dblLeft + 1, 0.063)
                ' Shows "0%" until Detail_Format overwrites it for the row.
                rtbDataProgPeriodPercent.Text = "0%"
                rtbDataProgPeriodPercent.Name = "dtPPpcent" & progPeriod.Index
                Me.Detail.Controls.Add(rtbDataProgPeriodPercent)
                dblLeft = dblLeft + 1.5
            Next
        Else
            ' The selected period is looked up by the setting's text form as the collection key;
            ' its Index then forms the control names.
            Dim progPeriod As ProgressPeriod = m_printSSheet.ProgressPeriods(My.Settings.Print_SelectedPP.ToString)
            Dim rtbProgPeriod As New DataDynamics.ActiveReports.RichTextBox
            rtbProgPeriod.Name = "PP" & progPeriod.Index
            rtbProgPeriod.RTF = m_printSettings.rtfReportString(progPeriod.Title)
            rtbProgPeriod.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            rtbProgPeriod.Font = m_printSettings.reportFont
            rtbProgPeriod.Location = New PointF(dblLeft, 0.063)
            rtbProgPeriod.Width = 1
            rtbProgPeriod.Height = 0.2
            Me.GroupHeader1.Controls.Add(rtbProgPeriod)

            Dim rtbDataProgPeriod As New DataDynamics.ActiveReports.RichTextBox
            rtbDataProgPeriod.Location = New PointF(dblLeft, 0.063)
            rtbDataProgPeriod.Width = 1
            rtbDataProgPeriod.Height = 0.2
            rtbDataProgPeriod.Name = "dtPP" & progPeriod.Index
            Me.Detail.Controls.Add(rtbDataProgPeriod)

            Dim rtbDataProgPeriodPercent As New DataDynamics.ActiveReports.RichTextBox
            rtbDataProgPeriodPercent.Height = 0.2
            rtbDataProgPeriodPercent.Width = 0.45
            rtbDataProgPeriodPercent.Location = New PointF(dblLeft + 1, 0.063)
            rtbDataProgPeriodPercent.Text = "0%"
            rtbDataProgPeriodPercent.Name = "dtPPpcent" & progPeriod.Index
            Me.Detail.Controls.Add(rtbDataProgPeriodPercent)
            ' With only one period this leaves 5.5, which becomes the print width.
            dblLeft = dblLeft + 1.5
        End If
        ' Print width grows with the number of periods shown, and Detail_Format sizes the
        ' separator line from it.
        Me.PrintWidth = dblLeft
    End Sub

End Class
