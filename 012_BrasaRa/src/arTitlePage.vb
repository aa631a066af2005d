' Builds a title-page report whose body is rich text, produced by one of two routes. If the style
' sheet marks the title page as prepended, the constructor wraps the style sheet's document
' element and a generated DocTitle block (title text and a date) in a RefSpec root, runs the
' supplied XSLT over it and loads the RTF result. Otherwise it loads RTF from the configured
' title-page file. Margins and the body width are set from the style sheet before either route,
' and header/footer visibility follows a style-sheet flag. ApplyHFFillters swaps DATE, TITLE,
' PAGENO and PAGETOTAL tokens using the stored page number, count and offset.
Option Explicit On

Imports System
Imports SchedData
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Printing
Imports System.Text
Imports System.IO

Public Class arTitlePage
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region "Member Variables"

    Private m_xslDoc As System.Xml.Xsl.XslCompiledTransform
    Private m_printStyleSheet As SchedData.clsPrintStyleSheet
    Private m_xmlHeaderFooterDoc As New System.Xml.XmlDocument

    Private m_intPageNumber As Integer
    Private m_intPageCount As Integer
    ''' <summary>
    ''' Added to both the page number and the page total in ApplyHFFillters.
    ''' </summary>
    Private m_intPageOffset As Integer

#End Region

#Region "Public Methods"

    Public Sub New(ByRef xslDoc As System.Xml.Xsl.XslCompiledTransform, _
                   ByRef sStyleSheet As SchedData.clsPrintStyleSheet, _
                   Optional ByVal xmlHeadersFooters As System.Xml.XmlDocument = Nothing, _
                   Optional ByVal intStartPageNo As Integer = 0, _
                   Optional ByVal intPageCount As Integer = 0)
        ' This call is required by the Windows Form Designer.
        Call InitializeReport()

        m_xslDoc = xslDoc
        m_printStyleSheet = sStyleSheet
       
        ' Margins must be set before SetControlsSize, which derives the print width from them;
        ' both need InitializeReport to have bound rtbTitlePage.
        Me.SetMargins()
        Me.SetControlsSize()

        If m_printStyleSheet.DisplayTitlePage = TitlePageStatus.Prepended Then
            'create a blank document then add our document element onto it
            Dim xmlTmp As New System.Xml.XmlDocument
            ' The generated DocTitle element sits after the style sheet's root inside RefSpec, so
            ' the transform sees styles and title data in one document.
            xmlTmp.LoadXml("<RefSpec>" & m_printStyleSheet.RetrieveStyleSheet.DocumentElement.OuterXml & "<DocTitle/></RefSpec>")


            Dim xmlStyle As System.Xml.XmlElement
            Dim xmlDocTitle As System.Xml.XmlElement
            Dim xmlTitleLine As System.Xml.XmlElement

            xmlStyle = xmlTmp.SelectSingleNode("//TitleStyle")
            xmlDocTitle = xmlTmp.SelectSingleNode("//DocTitle")
            xmlTitleLine = xmlTmp.CreateElement("Title")
            ' The title line's text comes from the TitleText extra option of the selected Title
            ' style.
            xmlTitleLine.InnerText = sStyleSheet.GetSelectedStyle("Title").GetExtraOption("TitleText")
            xmlDocTitle.AppendChild(xmlTitleLine)

            xmlStyle = xmlTmp.SelectSingleNode("//DateStyle")
            xmlTitleLine = xmlTmp.CreateElement("Date")
            ' The date is the fixed issue date when one is specified, otherwise the current time,
            ' both in the style sheet's DateFormat.
            If m_printStyleSheet.SpecifyIssueDate Then
                xmlTitleLine.InnerText = m_printStyleSheet.IssueDate.ToString(m_printStyleSheet.DateFormat)
            Else
                xmlTitleLine.InnerText = System.DateTime.Now.ToString(m_printStyleSheet.DateFormat)
            End If
            xmlDocTitle.AppendChild(xmlTitleLine)

            Me.rtbTitlePage.Clear()

            Dim xArguments = New System.Xml.Xsl.XsltArgumentList

            ' Passes "DocumentTitle" as the DocumentElement parameter, in the empty namespace, to
            ' the transform.
            xArguments.AddParam("DocumentElement", "", "DocumentTitle")

            Dim sb As StringBuilder = New StringBuilder
            Dim sw As StringWriter = New StringWriter(sb)

            ' The transform writes through the StringWriter into sb, whose text is then taken as
            ' RTF.
            m_xslDoc.Transform(xmlTmp, xArguments, sw)
            Me.rtbTitlePage.RTF = sb.ToString

        Else

            Me.rtbTitlePage.Clear()
            ' A missing or unreadable title-page file is swallowed, leaving the cleared, empty
            ' body.
            Try
                Me.rtbTitlePage.RTF = My.Computer.FileSystem.ReadAllText(m_printStyleSheet.TitlePageLocation)
            Catch ex As Exception


            End Try


        End If

        ' Replaces the field's initial empty document with the argument, which is Nothing when the
        ' caller omits it.
        m_xmlHeaderFooterDoc = xmlHeadersFooters

        m_intPageNumber = intStartPageNo
        m_intPageCount = intPageCount

        If sStyleSheet.DisplayTitlePageHeadersFooters Then
            Me.PageHeader.Visible = True
            Me.PageFooter.Visible = True
        Else
            Me.PageHeader.Visible = False
            Me.PageFooter.Visible = False
        End If
    End Sub

    Public Sub InitializeReport()
        LoadLayout(Me.GetType, "BrasaRa.arTitlePage.rpx")

        Me.PageHeader = Me.Sections("PageHeader")
        Me.Detail = Me.Sections("Detail")
        Me.PageFooter = Me.Sections("PageFooter")

        ' Header and footer boxes are bound by control position: index 0 is right, 1 centre, 2
        ' left, matching the layout file's order.
        Me.rtfHeaderRight = Me.PageHeader.Controls(0)
        Me.rtfHeaderCentre = Me.PageHeader.Controls(1)
        Me.rtfHeaderLeft = Me.PageHeader.Controls(2)

        Me.rtbTitlePage = Me.Detail.Controls(0)

        Me.rtfFooterRight = Me.PageFooter.Controls(0)
        Me.rtfFooterCentre = Me.PageFooter.Controls(1)
        Me.rtfFooterLeft = Me.PageFooter.Controls(2)

    End Sub

#End Region

#Region "Private Methods"

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter

    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox

    Private rtbTitlePage As DataDynamics.ActiveReports.RichTextBox

    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox


    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format


    End Sub

    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format


    End Sub

    ''' <summary>
    ''' Token replacement is case-sensitive and runs in a fixed order. With page number 3, count 10
    ''' and offset 0, "Page PAGENO of PAGETOTAL" becomes "Page 3 of 10". DATE and TITLE are replaced
    ''' first, so text they insert can still match the later PAGENO and PAGETOTAL checks.
    ''' </summary>
    Private Function ApplyHFFillters(ByVal strToFormat As String) As String
        Dim strDate As String = ""

        If m_printStyleSheet.SpecifyIssueDate Then
            strDate = m_printStyleSheet.IssueDate.ToString(m_printStyleSheet.DateFormat)
        Else
            strDate = System.DateTime.Now.ToString(m_printStyleSheet.DateFormat)
        End If

        strToFormat = strToFormat.Replace("DATE", strDate)
        strToFormat = strToFormat.Replace("TITLE", m_printStyleSheet.DocTitle)

        If strToFormat.Contains("PAGENO") Then
            strToFormat = strToFormat.Replace("PAGENO", CStr(m_intPageNumber + m_intPageOffset))
        End If

        If strToFormat.Contains("PAGETOTAL") Then
            strToFormat = strToFormat.Replace("PAGETOTAL", CStr(m_intPageCount + m_intPageOffset))
        End If

        Return strToFormat

    End Function

    Private Sub SetMargins()
        With Me.PageSettings.Margins
            ' Each style-sheet margin is scaled by 0.39 before it is assigned, so a margin of 2
            ' becomes 0.78.
            .Top = m_printStyleSheet.MarginTop * 0.39
            .Bottom = m_printStyleSheet.MarginBottom * 0.39
            .Left = m_printStyleSheet.MarginLeft * 0.39
            .Right = m_printStyleSheet.MarginRight * 0.39
        End With
    End Sub

    Private Sub SetControlsSize()

        With Me.PageSettings

            ' The printable width is the paper width less both side margins.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left
            ' Stretches the body box from its left edge to the right edge of the printable width.
            Me.rtbTitlePage.Width = Me.PrintWidth - Me.rtbTitlePage.Left

        End With

    End Sub

#End Region

End Class
