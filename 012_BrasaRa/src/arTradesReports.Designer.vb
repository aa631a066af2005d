Partial Public Class arTradesReport

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "BrasaRa.arTradesReport.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.ghTitle = CType(Me.Sections("ghTitle"), DataDynamics.ActiveReports.GroupHeader)
        Me.ghTOC = CType(Me.Sections("ghTOC"), DataDynamics.ActiveReports.GroupHeader)
        Me.ghSectionCollections = CType(Me.Sections("ghSectionCollections"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.gfSectionCollections = CType(Me.Sections("gfSectionCollections"), DataDynamics.ActiveReports.GroupFooter)
        Me.gfSectionBasedGeneralSummary = CType(Me.Sections("gfSectionBasedGeneralSummary"), DataDynamics.ActiveReports.GroupFooter)
        Me.gfTitle = CType(Me.Sections("gfTitle"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.rtfHeaderLeft = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfHeaderCentre = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.tbTotalPages = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.rtfHeaderRight = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.RichTextBox)
        Me.lnHeadLine = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Line)
        Me.srTitlePage = CType(Me.ghTitle.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.srTOC = CType(Me.ghTOC.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.srSections = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.srGeneralSummary = CType(Me.gfSectionBasedGeneralSummary.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.rtfFooterLeft = CType(Me.PageFooter.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfFooterCentre = CType(Me.PageFooter.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.tbTotalPages2 = CType(Me.PageFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.rtfFooterRight = CType(Me.PageFooter.Controls(3), DataDynamics.ActiveReports.RichTextBox)
        Me.lnFooterLine = CType(Me.PageFooter.Controls(4), DataDynamics.ActiveReports.Line)
    End Sub

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents ghTitle As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents ghTOC As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents ghSectionCollections As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents gfSectionCollections As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents gfSectionBasedGeneralSummary As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents gfTitle As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private tbTotalPages As DataDynamics.ActiveReports.TextBox
    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private lnHeadLine As DataDynamics.ActiveReports.Line
    Private srTitlePage As DataDynamics.ActiveReports.SubReport
    Private srTOC As DataDynamics.ActiveReports.SubReport
    Private srSections As DataDynamics.ActiveReports.SubReport
    Private srGeneralSummary As DataDynamics.ActiveReports.SubReport
    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private tbTotalPages2 As DataDynamics.ActiveReports.TextBox
    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    Private lnFooterLine As DataDynamics.ActiveReports.Line
End Class
