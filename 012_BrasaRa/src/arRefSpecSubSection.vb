' Renders one subsection of a reference-specification section. The group header shows the
' subsection title, and the detail band prints one clause per row, each turned from clause XML
' into RTF by the shared XSLT under a different DocumentElement parameter. The caller supplies
' margins that are already scaled, and the constructor applies them. ReInitalise must follow to
' load the title, the clause list and the keep-together setting before the report runs.
' Detail_Format walks the clause list with a counter that ReInitalise resets to zero.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports SchedData
Imports System.Collections.Generic
Imports System.Xml.XPath
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Public Class arRefSpecSubSection
    Inherits ActiveReport

    Private m_xslDoc As XslCompiledTransform
    Private m_objSection As clsRefSpecSectionLite
    Private m_lstClause As New List(Of XmlDocument)
    Private m_intCurrent As Integer = 0
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing

    Private rtbSubSection As DataDynamics.ActiveReports.RichTextBox
    Private rtbSubSectionBody As DataDynamics.ActiveReports.RichTextBox

    ''' <summary>
    ''' Margins arrive already scaled by the parent report, so no conversion happens here.
    ''' </summary>
    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByVal top As Single, ByVal bottom As Single, ByVal left As Single, ByVal right As Single)
        Call InitializeReport()
        Call Me.SetMargins(top, bottom, left, right)
        Call Me.SetControlsSize()
        m_xslDoc = xslDoc
    End Sub

#Region " ActiveReports Designer generated code "

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer. 
    'Do not modify it using the code editor.
    Public Sub InitializeReport()
        LoadLayout(Me.GetType, "BrasaRa.arRefSpecSubSection.rpx")
        Me.GroupHeader1 = Sections("GroupHeader1")
        Me.Detail = Sections("Detail")
        Me.GroupFooter1 = Sections("GroupFooter1")

        Me.rtbSubSection = GroupHeader1.Controls(0)
        Me.rtbSubSectionBody = Detail.Controls(0)
    End Sub

#End Region

    Friend Sub ReInitalise(ByVal objSection As clsRefSpecSectionLite, ByVal strSubSectionTitle As String)
        m_objSection = objSection
        ' Resetting the clause list and the counter lets the same instance be reused for another
        ' subsection.
        m_lstClause = New List(Of XmlDocument)
        m_intCurrent = 0

        '' Set title for subsection.
        Me.rtbSubSection.Clear()
        Dim args As New XsltArgumentList : args.AddParam("DocumentElement", "", "SubSectionTitle")
        Dim sb As New StringBuilder : Dim strWriter As New StringWriter(sb)
        ' The title comes from the named subsection of the section XML, transformed with the
        ' "SubSectionTitle" mode.
        Call m_xslDoc.Transform(objSection.GetNamedSubSection(strSubSectionTitle), args, strWriter)
        Me.rtbSubSection.RTF = sb.ToString
        ' The clause documents drive the detail band: the list data source supplies the row count,
        ' and Detail_Format reads each clause through m_intCurrent.
        m_lstClause = objSection.GetListClauseXML(strSubSectionTitle)

        ' Set TOP LEVEL LIST FOR SUBREPORT.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstClause)

        '' Turn KeepTogether off.
        Me.Detail.KeepTogether = False

        ' Check if should be keep together.
        Dim objClauseStyle As XmlElement = objSection.SectionXML.SelectSingleNode("//ClauseStyle")
        ' KeepTogether is first reset to False so that a setting from an earlier call does not
        ' carry over. Only the first ClauseStyle element anywhere in the section XML is read, and
        ' its NoLineBreak attribute must equal the exact string "True" for clause rows to be kept
        ' unsplit.
        If Not objClauseStyle Is Nothing Then
            If objClauseStyle.GetAttribute("NoLineBreak") = "True" Then
                Me.Detail.KeepTogether = True
            End If
        End If
    End Sub

    Private Sub SetMargins(ByVal top As Single, ByVal bottom As Single, ByVal left As Single, ByVal right As Single)
        With Me.PageSettings.Margins
            .Top = top
            .Bottom = bottom
            .Left = left
            .Right = right
        End With
    End Sub

    Private Sub SetControlsSize()
        With Me.PageSettings
            ' Both rich text boxes stretch from their left position to the print width. For
            ' example, paper width 8.5 with margins of 1 and 1 gives a print width of 6.2.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left - 0.3
            Me.rtbSubSectionBody.Width = Me.PrintWidth - Me.rtbSubSectionBody.Left
            Me.rtbSubSection.Width = Me.PrintWidth - Me.rtbSubSection.Left
        End With
    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' The counter, not the data source, decides which clause is printed, and the guard stops
        ' reads past the end of the list.
        If m_intCurrent < m_lstClause.Count Then
            Dim xmlClause As XmlDocument = m_lstClause.Item(m_intCurrent)
            m_intCurrent = m_intCurrent + 1
            Me.rtbSubSectionBody.Clear() : Dim args As New XsltArgumentList : args.AddParam("DocumentElement", "", "ClauseBody")
            Dim sb As New StringBuilder : Dim sw As New StringWriter(sb)
            ' Flushing before reading the StringBuilder makes sure all of the written RTF is
            ' present in it.
            Call m_xslDoc.Transform(xmlClause, args, sw) : sw.Flush()
            Me.rtbSubSectionBody.RTF = sb.ToString
        End If
    End Sub
End Class
