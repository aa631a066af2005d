' Lays out a list of headings with one detail row each, rendering every heading as a nested
' arSchedSection inside the detail subreport. The list is both the data source and the list
' Detail_Format reads by index through m_intCurrent, so rows and headings stay in step. For each
' heading it reports progress, adds a bookmark under the parent path and passes the extended path
' to the section. That section's own subheadings come back here one level deeper.
Imports SchedData
Imports System.Xml.Xsl

Public Class arSchedSubSection
    Inherits DataDynamics.ActiveReports.ActiveReport

    Private m_xslDoc As XslCompiledTransform
    Private m_intCurrent As Integer = 0
    ''' <summary>
    ''' Holds the caller's list reference, which is also bound as the data source.
    ''' </summary>
    Private m_lstSection As Generic.List(Of SDHeading)
    Private m_printStyleSheet As clsPrintStyleSheet
    Private m_strParentPath As String

    Private m_singPseudoRightMargin As Single

#Region " ActiveReports Designer generated code "

    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByRef sSheet As clsPrintStyleSheet, ByVal lstHeadings As Generic.List(Of SDHeading), ByVal parentPath As String)
        MyBase.New()

        InitializeReport()
        m_printStyleSheet = sSheet
        m_xslDoc = xslDoc

        m_lstSection = lstHeadings
        ' Binding in the constructor means no separate set-up call is needed, unlike
        ' arSchedSection.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(lstHeadings)

        SetMargins()
        SetControlsSize()
        m_strParentPath = parentPath

    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private srHeading As DataDynamics.ActiveReports.SubReport
    Public Sub InitializeReport()
        LoadLayout(Me.GetType, "BrasaRa.arSchedSubSection.rpx")
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)

        srHeading = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.SubReport)
    End Sub

#End Region

    ''' <summary>
    ''' Same margin rules as arSchedSection: style-sheet values scaled by 0.39 and a fixed 0.078
    ''' right margin when thumb tabs are shown.
    ''' </summary>
    Private Sub SetMargins()
        Dim objMargins As DataDynamics.ActiveReports.Document.Margins
        objMargins = PageSettings.Margins

        objMargins.Top = m_printStyleSheet.MarginTop * 0.39

        objMargins.Bottom = m_printStyleSheet.MarginBottom * 0.39

        objMargins.Left = m_printStyleSheet.MarginLeft * 0.39

        Me.m_singPseudoRightMargin = m_printStyleSheet.MarginRight * 0.39

        If m_printStyleSheet.DisplayThumbTabs Then
            objMargins.Right = 0.078
        Else
            objMargins.Right = m_printStyleSheet.MarginRight * 0.39
        End If
        objMargins = Nothing
    End Sub


    Private Sub SetControlsSize()

        Dim objPageSettings As DataDynamics.ActiveReports.PageSettings = PageSettings
        Me.PrintWidth = objPageSettings.PaperWidth - objPageSettings.Margins.Right - objPageSettings.Margins.Left


        ' The heading subreport spans the width between the margins, less its left offset.
        srHeading.Width = objPageSettings.PaperWidth - objPageSettings.Margins.Right - objPageSettings.Margins.Left - srHeading.Left


        If m_printStyleSheet.CashColumnTotal > 0 Then
            Dim intCashColTotal As Integer = m_printStyleSheet.CashColumnTotal
            Dim sngColWidth As Single = CSng(m_printStyleSheet.CashColumnWidth * 0.39)

            Dim x As Integer
            For x = 0 To intCashColTotal - 1
            Next

        End If

        objPageSettings = Nothing

    End Sub


    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        '-- Set the data for the subreport
        If m_intCurrent < m_lstSection.Count Then
            ' The index walks the list once in step with the detail rows and is never reset.
            Dim objSection As SDHeading = m_lstSection(m_intCurrent)
            m_intCurrent += 1
            modProgress.UpdateProgress("Processing section: " & objSection.Number & " " & objSection.Title)
            ' The path is parent, backslash, number and title; for example, parent "1 General"
            ' with heading 1.2 "Walls" gives "1 General\1.2 Walls", and the same string becomes
            ' the child's parent path.
            Me.Detail.AddBookmark(m_strParentPath & "\" & objSection.Number & " " & objSection.Title)
            Dim objSectionReport As New arSchedSection(m_xslDoc, m_printStyleSheet, m_strParentPath & "\" & objSection.Number & " " & objSection.Title)
            ' ReInitalise must run before the report is assigned, since it sets the title, the
            ' construction data source and the subheading footer.
            objSectionReport.ReInitalise(objSection)
            srHeading.Report = objSectionReport
        End If
    End Sub


End Class
