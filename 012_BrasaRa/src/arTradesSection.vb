' Prints one schedule section for a single trade. ReInitalise runs the section heading through an
' XSLT stylesheet to build the RTF title, then binds the report to those constructions that
' contain the trade. Each Detail row hosts an arTradesConstruction subreport, and the group footer
' hosts an arTradesSubSection for the section's sub headings. The constructor has to load the
' layout, then set margins, then size controls. ReInitalise must run before the report is
' processed, because it sets the section, the construction list and the data source that the
' Format handlers read.
Option Strict On
Option Explicit On

Imports SchedData
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.DataSources
Imports DataDynamics.ActiveReports.Section
Imports System.Text


Public Class arTradesSection
    Inherits DataDynamics.ActiveReports.ActiveReport

    Private m_xslDoc As XslCompiledTransform
    ''' <summary>
    ''' Index of the next construction to print; each Detail Format advances it and nothing resets
    ''' it, so an instance serves one run of one section.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_lstConstructions As List(Of SDConstruction)
    Private m_objSection As SDHeading

    Private m_printStyleSheet As clsPrintStyleSheet
    Private m_strParentPath As String
    Private m_strTradeName As String

    ''' <summary>
    ''' Keeps the style sheet's right margin even when thumb tabs replace the page's right margin,
    ''' so the title width can still use it.
    ''' </summary>
    Private m_singPseudoRightMargin As Single

    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByRef sSheet As clsPrintStyleSheet, ByVal parentPath As String, _
                    ByVal strTradeName As String)
        MyBase.New()
        InitializeReport()

        m_printStyleSheet = sSheet
        m_strTradeName = strTradeName
        m_xslDoc = xslDoc
        ' SetControlsSize reads the margins and m_singPseudoRightMargin set here, so this order
        ' must hold.
        SetMargins()
        SetControlsSize()
        m_strParentPath = parentPath


    End Sub

#Region " ActiveReports Designer generated code "

    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents gfSubHeadings As DataDynamics.ActiveReports.GroupFooter = Nothing

    Dim rtbTitle As DataDynamics.ActiveReports.RichTextBox
    Dim srConstructions As DataDynamics.ActiveReports.SubReport
    Dim srSubHeadings As DataDynamics.ActiveReports.SubReport


    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub InitializeReport()
        ' The controls below are taken by index 0 of their sections, so the layout must keep each
        ' one first in its section.
        Me.LoadLayout(Me.GetType, "BrasaRa.arTradesSection.rpx")
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.gfSubHeadings = CType(Me.Sections("gfSubHeadings"), DataDynamics.ActiveReports.GroupFooter)

        rtbTitle = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        srConstructions = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.SubReport)
        srSubHeadings = CType(Me.gfSubHeadings.Controls(0), DataDynamics.ActiveReports.SubReport)
    End Sub

#End Region

    Friend Sub ReInitalise(ByVal objSection As SDHeading)
        m_objSection = objSection

        Dim objConstruction As SDConstruction
        rtbTitle.Clear()

        'Load up the header
        Dim xmlDoc As New XmlDocument
        Dim xsArgs As New XsltArgumentList


        ' Passed to the stylesheet with an empty namespace as the parameter DocumentElement.
        xsArgs.AddParam("DocumentElement", "", "SectionTitle")

        ' The two DirectCasts below rely on this order: FirstChild is StyleSheet and LastChild is
        ' SectionHeading.
        xmlDoc.LoadXml( _
                        "<Schedule>" & _
                            "<StyleSheet />" & _
                            "<SectionHeading />" & _
                        "</Schedule>")

        Dim xmlEle As XmlElement
        xmlEle = DirectCast(xmlDoc.DocumentElement.FirstChild, XmlElement)
        ' The selected "Section" style is written into a new SectionStyle element under
        ' StyleSheet.
        xmlEle.AppendChild(m_printStyleSheet.GetSelectedStyle("Section").PopulateXmlElementAsRTFForPrinting(xmlDoc.CreateElement("SectionStyle")))

        xmlEle = DirectCast(xmlDoc.DocumentElement.LastChild, XmlElement)

        xmlEle.SetAttribute("number", objSection.Number)
        xmlEle.SetAttribute("title", objSection.Title)

        Dim strBuild As New StringBuilder
        Dim writer As New StringWriter(strBuild)


        ' The transform writes into strBuild through writer, and that text becomes the title's
        ' RTF.
        m_xslDoc.Transform(xmlDoc, xsArgs, writer)


        rtbTitle.RTF = strBuild.ToString


        m_lstConstructions = New List(Of SDConstruction)
        ' Only constructions for which ContainsTrade is true for this trade are kept, in the order
        ' GetConstructions returns them.
        For Each objConstruction In objSection.GetConstructions(False)
            If objConstruction.ContainsTrade(m_strTradeName) Then
                m_lstConstructions.Add(objConstruction)
            End If

        Next objConstruction


        ' One Detail row is produced per filtered construction, and Detail_Format walks the same
        ' list in the same order.
        DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstConstructions)

        GroupHeader1.GroupKeepTogether = DataDynamics.ActiveReports.GroupKeepTogether.FirstDetail
        ' This tests the unfiltered construction count, so only a section with no constructions at
        ' all switches to All.
        If objSection.GetConstructions(False).Count = 0 Then
            GroupHeader1.GroupKeepTogether = DataDynamics.ActiveReports.GroupKeepTogether.All
        End If

        ' The footer is only ever made visible here, and gfSubHeadings_Format checks this flag.
        If objSection.GetSubHeadings.Count > 0 Then gfSubHeadings.Visible = True
    End Sub

    Private Sub SetMargins()
        With Me.PageSettings.Margins
            ' Each style sheet margin is multiplied by 0.39; for example, a MarginTop of 2.5 gives
            ' 0.975.
            .Top = CSng(m_printStyleSheet.MarginTop * 0.39)
            .Bottom = CSng(m_printStyleSheet.MarginBottom * 0.39)
            .Left = CSng(m_printStyleSheet.MarginLeft * 0.39)

            m_singPseudoRightMargin = CSng(m_printStyleSheet.MarginRight * 0.39)

            If m_printStyleSheet.DisplayThumbTabs Then
                .Right = 0.078F
            Else
                .Right = CSng(m_printStyleSheet.MarginRight * 0.39)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Set the width of the controls on this report
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetControlsSize()
        With Me.PageSettings
            ' Calculate the width of the report and the subreports based only on the widths of the physical page of the printer, minus margins.
            ' Do not take into account report engine page adjustments.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left
            ' For example, with PaperWidth 8.27, pseudo margin 0.78, left margin 0.78 and Left 0,
            ' the title gets 8.27 - 0.78 - 0.78 - 0.3 = 6.41 before cash columns are taken off.
            rtbTitle.Width = CSng(.PaperWidth - m_singPseudoRightMargin - .Margins.Left - 0.3 - rtbTitle.Left)
            srConstructions.Width = .PaperWidth - .Margins.Right - .Margins.Left - srConstructions.Left
            srSubHeadings.Width = .PaperWidth - .Margins.Right - .Margins.Left - srSubHeadings.Left

            ' CASH COLUMN
            If m_printStyleSheet.CashColumnTotal > 0 Then
                Dim totalCashColumns As Integer = m_printStyleSheet.CashColumnTotal
                Dim singCashWidth As Single = CSng(m_printStyleSheet.CashColumnWidth * 0.39)
                Dim i As Integer

                ' Each cash column narrows only the title; for example, two columns of width 2
                ' remove 2 × 0.78 = 1.56. The subreport widths stay unchanged.
                For i = 0 To totalCashColumns - 1
                    rtbTitle.Width = rtbTitle.Width - singCashWidth
                Next i
            End If

        End With
    End Sub


    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Dim objConstruction As SDConstruction
        ' If Format fires more often than there are constructions, srConstructions keeps its
        ' previous report.
        If m_intCurrent < m_lstConstructions.Count Then
            objConstruction = m_lstConstructions(m_intCurrent)
            m_intCurrent += 1

            ' Each row gets a new construction report built from the shared stylesheet, print
            ' style and trade.
            srConstructions.Report = New arTradesConstruction(m_xslDoc, m_printStyleSheet, objConstruction, m_strTradeName)

        End If
    End Sub

    Private Sub gfSubHeadings_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles gfSubHeadings.Format

        If gfSubHeadings.Visible Then
            ' The parent path is passed on so that the sub section report can build its bookmarks
            ' beneath it.
            srSubHeadings.Report = New arTradesSubSection(m_xslDoc, m_printStyleSheet, m_objSection.GetSubHeadings, m_strParentPath, m_strTradeName)

        End If
    End Sub
End Class
