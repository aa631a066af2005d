Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
''' <summary>
''' Report listing the clauses amended in a section's latest revision: number, title and the
''' kind of change (Added, Deleted, Revised). Sub-report of arMainReport beside
''' arSectionRevisionSummary, with the same layout of one heading and three columns.
''' </summary>
Public Class arClauseAmendmentsSummary
    Inherits DataDynamics.ActiveReports.ActiveReport
    Private WithEvents PageHeader As PageHeader
    Private WithEvents GroupHeader2 As GroupHeader
    Private WithEvents Detail As Detail
    Private WithEvents GroupFooter2 As GroupFooter
    Private WithEvents PageFooter As PageFooter

    Private lblRevisionOrNumber As Label
    Private lblSectionOrClauses As Label
    Private lblNotesOrClause As Label

    ''' <summary>
    ''' m_nIndex is the 1-based position of the last row fetched; FetchData increments it before
    ''' reading, so it starts at 0.
    ''' </summary>
    Private m_colClauseRevisionChanges As Collection
    Private m_nIndex As Integer = 0

    <CLSCompliant(False)> Public Sub New(ByVal colClauseRevisionChanges As Collection, ByVal objPrintOptions As clsPrintOptions, ByVal objRevisionStyle As SpecData2.CharFormat, ByVal strLastRevisionCode As String)
        MyBase.New()
        ' LoadLayout must run before the lookups below, because the section and label fields are
        ' read from the layout it loads.
        Me.LoadLayout(Me.GetType, "BrabeRel.arClauseAmendmentsSummary.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), PageHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), Detail)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), PageFooter)
        ' The three heading labels are taken from GroupHeader2 by control position 0, 1 and 2, so
        ' reordering the controls in the layout changes which label each field holds.
        Me.lblRevisionOrNumber = CType(Me.GroupHeader2.Controls(0), Label)
        Me.lblSectionOrClauses = CType(Me.GroupHeader2.Controls(1), Label)
        Me.lblNotesOrClause = CType(Me.GroupHeader2.Controls(2), Label)

        m_colClauseRevisionChanges = colClauseRevisionChanges
        ' An empty revision code leaves the heading text that the layout supplies.
        If strLastRevisionCode <> "" Then
            lblSectionOrClauses.Text = "Clause amendments in revision " & strLastRevisionCode
        End If
        ' Without a revision style, the RevisionInfo style keeps the font and colour from the
        ' layout.
        If Not objRevisionStyle Is Nothing Then
            Dim R As Integer, G As Integer, B As Integer
            GetColorCodeToRGB(objRevisionStyle.Color, R, G, B)
            With Me.StyleSheet.Item("RevisionInfo")
                .FontName = objRevisionStyle.Font
                .ForeColor = System.Drawing.Color.FromArgb(R, G, B)
            End With
        End If
        With PageSettings.Margins
            'Convert Twips to Inch   1 Inch = 1440 Twip
            .Top = objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Bottom = objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Left = objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub

    ''' <summary>
    ''' These field names must match the ones FetchData fills and the layout binds.
    ''' </summary>
    Private Sub arClauseAmendmentsSummary_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        Me.Fields.Add("ClauseNumber")
        Me.Fields.Add("ClauseTitle")
        Me.Fields.Add("ClauseRevisionChange")
    End Sub

    Private Sub arClauseAmendmentsSummary_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        m_nIndex += 1
        ' The report ends when the collection is Nothing or the index passes Count. Example: with
        ' 3 items, calls 1 to 3 each fill a row and the fourth sets EOF. An empty collection gives
        ' no rows.
        eArgs.EOF = m_colClauseRevisionChanges Is Nothing OrElse m_nIndex > m_colClauseRevisionChanges.Count
        If Not eArgs.EOF Then
            ' Collection items are 1-based, which matches m_nIndex. Each item is assigned as
            ' clsItemDetails, so an item of another type fails here.
            Dim objItemDetails As clsItemDetails = m_colClauseRevisionChanges.Item(m_nIndex)
            Me.Fields("ClauseNumber").Value = objItemDetails.ClauseNumber
            Me.Fields("ClauseTitle").Value = objItemDetails.ClauseTitle
            Me.Fields("ClauseRevisionChange").Value = objItemDetails.ClauseRevisionChange
        End If
    End Sub
End Class
