' Renders one reference-specification section as a report. A group header shows the section title
' as RTF produced by the shared XSLT, with an optional bordered thumb tab showing the section key.
' The detail band embeds one sub-report per subsection title. The constructor loads the layout,
' scales the stylesheet margins by 0.39 and sizes the controls. ReInitalise must then be called
' with a section before the report runs, because it sets the title, the tab and the data source.
' Each Detail.Format pass takes the next subsection title, builds a fresh arRefSpecSubSection for
' it and hands it to the sub-report control.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports System.Xml.Xsl
Imports SchedData
Imports System.Collections.Generic
Imports System.Xml.XPath
Imports System.Text
Imports System.IO

Public Class arRefSpecSection
    Inherits ActiveReport

    Private m_xslDoc As XslCompiledTransform
    ''' <summary>
    ''' Index of the next subsection title that Detail_Format will print; it is only ever
    ''' incremented.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_lstSubSects As List(Of String)
    Private m_arSubSect As arRefSpecSubSection
    Private m_objSection As clsRefSpecSectionLite
    Private m_pStyleSheet As clsPrintStyleSheet
    ''' <summary>
    ''' These four margins are already scaled by 0.39 and are passed unchanged to every subsection
    ''' report, so nested pages use the same margins as this one.
    ''' </summary>
    Private m_singTop As Single
    Private m_singBottom As Single
    Private m_singLeft As Single
    Private m_singRight As Single
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing

    Private rtbTitle As DataDynamics.ActiveReports.RichTextBox
    Private shpThumb As DataDynamics.ActiveReports.RichTextBox
    Private srClause As DataDynamics.ActiveReports.SubReport

    ''' <summary>
    ''' InitializeReport must run first, because SetMargins and SetControlsSize touch controls it
    ''' binds from the layout. For example, a MarginTop of 2 becomes a top margin of 0.78.
    ''' </summary>
    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByRef pStylesheet As clsPrintStyleSheet)
        Call InitializeReport()
        m_xslDoc = xslDoc
        m_pStyleSheet = pStylesheet
        m_singTop = m_pStyleSheet.MarginTop * 0.39
        m_singBottom = m_pStyleSheet.MarginBottom * 0.39
        m_singLeft = m_pStyleSheet.MarginLeft * 0.39
        m_singRight = m_pStyleSheet.MarginRight * 0.39

        m_arSubSect = New arRefSpecSubSection(xslDoc, m_singTop, m_singBottom, m_singLeft, m_singRight)
        Call Me.SetMargins()
        Call Me.SetControlsSize()
    End Sub

#Region " ActiveReports Designer generated code "

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer. 
    'Do not modify it using the code editor.
    Public Sub InitializeReport()
        LoadLayout(Me.GetType, "BrasaRa.arRefSpecSection.rpx")
        Me.GroupHeader1 = Sections("GroupHeader1")
        Me.Detail = Sections("Detail")
        Me.GroupFooter1 = Sections("GroupFooter1")

        ' Controls are fetched by their position in each section, so reordering them in the layout
        ' file would bind the wrong control.
        Me.rtbTitle = Me.GroupHeader1.Controls(0)
        Me.shpThumb = Me.GroupHeader1.Controls(1)

        Me.srClause = Me.Detail.Controls(0)
    End Sub

#End Region

    Friend Sub ReInitalise(ByVal objSection As clsRefSpecSectionLite)
        m_objSection = objSection

        '' Set title
        Me.rtbTitle.Clear()
        ' The DocumentElement parameter selects which part of the shared transform runs;
        ' "SectionTitle" produces the title RTF from the section XML.
        Dim args As New XsltArgumentList : args.AddParam("DocumentElement", "", "SectionTitle")
        Dim sb As New StringBuilder : Dim strWriter As New StringWriter(sb)
        Call m_xslDoc.Transform(objSection.SectionXML, args, strWriter)
        Me.rtbTitle.RTF = sb.ToString
        m_lstSubSects = New List(Of String)

        m_lstSubSects = objSection.ListOfSubSectionTitles()
        If m_pStyleSheet.DisplayThumbTabs = True Then
            ' The tab starts 0.078 to the right of the title's right edge and stretches to 0.078
            ' short of the print width.
            Me.shpThumb.Left = Me.rtbTitle.Width + (Me.rtbTitle.Left + 0.078)
            Me.shpThumb.Width = Me.PrintWidth - (Me.shpThumb.Left + 0.078)
            Me.shpThumb.Top = Me.shpThumb.Top + 0.0039
            Me.shpThumb.Height = Me.rtbTitle.Height + 0.078
            Me.shpThumb.Border.MarginsInPoints(3.0!, 3.0!)
            Me.shpThumb.Border.BottomStyle = BorderLineStyle.ThickSolid
            Me.shpThumb.Border.LeftStyle = BorderLineStyle.ThickSolid
            Me.shpThumb.Border.RightStyle = BorderLineStyle.ThickSolid
            Me.shpThumb.Border.TopStyle = BorderLineStyle.ThickSolid

            Me.shpThumb.Text = objSection.SectionKey
            ' Selecting the whole key lets the centring and the bold font apply to all of its
            ' text; the font is a bold copy of the title's current selection font.
            Me.shpThumb.SelectionStart = 0 : Me.shpThumb.SelectionLength = objSection.SectionKey.Length
            Me.shpThumb.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center
            Me.shpThumb.SelectionFont = New System.Drawing.Font(Me.rtbTitle.SelectionFont, System.Drawing.FontStyle.Bold)
        Else
            Me.shpThumb.Visible = False
        End If

        ' There is one data row per subsection title, so Detail.Format fires once for each title.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstSubSects)
    End Sub

    Private Sub SetMargins()
        With Me.PageSettings.Margins
            .Top = m_singTop
            .Bottom = m_singBottom
            .Left = m_singLeft
            ' With thumb tabs the real right margin shrinks to 0.078 so the tab can reach into the
            ' margin area; SetControlsSize still keeps the title and sub-report clear of the
            ' stylesheet's right margin through m_singRight.
            If m_pStyleSheet.DisplayThumbTabs = True Then
                .Right = 0.078
            Else
                .Right = m_singRight
            End If
        End With
    End Sub

    Private Sub SetControlsSize()
        With Me.PageSettings
            ' Example: paper width 8.5, left margin 1 and right margin 0.078 give a print width of
            ' 7.122. The title and sub-report widths instead subtract m_singRight, which leaves
            ' room for the tab.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left - 0.3
            Me.rtbTitle.Width = .PaperWidth - m_singRight - .Margins.Left - 0.3 - Me.rtbTitle.Left
            Me.srClause.Width = .PaperWidth - m_singRight - .Margins.Left - 0.3 - Me.srClause.Left
        End With
    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' The guard stops extra Format calls from reading past the end of the title list.
        If m_intCurrent < m_lstSubSects.Count Then
            Dim strItem As String = m_lstSubSects.Item(m_intCurrent)
            ' A new sub-report instance is built for each title, so every subsection gets its own
            ' data source and its own clause counter.
            m_intCurrent = m_intCurrent + 1 : m_arSubSect = New arRefSpecSubSection(m_xslDoc, m_singTop, m_singBottom, m_singLeft, m_singRight)
            m_arSubSect.ReInitalise(m_objSection, strItem)
            Me.srClause.Report() = m_arSubSect
        End If
    End Sub

End Class
