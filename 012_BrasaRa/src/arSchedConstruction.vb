' Prints one construction of a schedule. The group header holds the construction number and title
' as RTF, with an optional thumb tab showing the number; the detail band prints one row per work
' item, and a footer line is shown when the stylesheet defines cash columns. The constructor does
' all the setup: margins, control widths, the data source, the title transform, and a reusable XML
' document that carries the work-item style elements. Each Detail.Format call takes the next work
' item, builds a WorkItem element from it and its visible properties, swaps that element into the
' reusable document, and transforms the whole document to RTF. Cash columns narrow the title and
' work-item boxes to leave space on the right.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports SchedData
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.Collections.Generic
Imports System.Text
Imports System.IO

Public Class arSchedConstruction
    Inherits ActiveReport

    Private m_xslDoc As XslCompiledTransform
    Private m_intCurrent As Integer = 0
    Private m_objCons As SchedData.SDConstruction
    Private m_printStyleSheet As clsPrintStyleSheet
    Private m_lstWI As List(Of SchedData.SDWorkItem)
    Private m_docWIToTransform As XmlDocument
    ''' <summary>
    ''' Holds the stylesheet's right margin scaled by 0.39. It is kept separately because, with
    ''' thumb tabs, the page's real right margin is cut to 0.078.
    ''' </summary>
    Private m_singPseudoRightMargin As Single
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing

    Private rtbConsTitle As DataDynamics.ActiveReports.RichTextBox
    Private shpThumb As DataDynamics.ActiveReports.RichTextBox
    Private rtbWI As DataDynamics.ActiveReports.RichTextBox
    Private lnTotal As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Order matters here: InitializeReport binds the controls, and SetMargins must run before
    ''' SetControlsSize because the widths are computed from the margins and from
    ''' m_singPseudoRightMargin.
    ''' </summary>
    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByRef sSheet As clsPrintStyleSheet, ByVal objCons As SchedData.SDConstruction)
        Call InitializeReport()

        '' Set properties.
        m_printStyleSheet = sSheet
        m_xslDoc = xslDoc
        m_objCons = objCons
        Call Me.SetMargins()
        Call Me.SetControlsSize()


        '' Get list of work items.
        m_lstWI = New List(Of SDWorkItem)
        ' The work items are taken directly from the construction. The list data source then gives
        ' one detail row per item, while Detail_Format reads the items in order through
        ' m_intCurrent.
        m_lstWI = objCons.WorkItems

        '' Send them to the data source.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstWI)


        '' ***
        '' Construction titles
        '' ***

        '' Get details.
        Me.rtbConsTitle.Clear()
        Dim xmlDoc As New XmlDocument
        Dim args As New XsltArgumentList : args.AddParam("DocumentElement", "", "Construction")
        ' The skeleton has a StyleSheet slot first and a Construction slot last; the FirstChild
        ' and LastChild lookups below rely on this order.
        xmlDoc.LoadXml("<Schedule><StyleSheet /><Construction /></Schedule>")
        Dim xmlElem As XmlElement

        '' Get stylesheet. ( top level tag for construction is "Construction")
        xmlElem = xmlDoc.DocumentElement.FirstChild
        ' The Construction style is written as RTF-ready content into a ConstructionStyle element
        ' so the transform can format the title with it.
        xmlElem.AppendChild(m_printStyleSheet.GetSelectedStyle("Construction").PopulateXmlElementAsRTFForPrinting(xmlDoc.CreateElement("ConstructionStyle")))

        '' Get Construction details.
        xmlElem = xmlDoc.DocumentElement.LastChild
        xmlElem.SetAttribute("number", objCons.Number)
        xmlElem.SetAttribute("title", objCons.Title)

        Dim sb As New StringBuilder : Dim strWriter As New StringWriter(sb)
        ' The "Construction" parameter selects the construction-title part of the transform.
        Call m_xslDoc.Transform(xmlDoc, args, strWriter)
        Me.rtbConsTitle.RTF = sb.ToString

        ''    ***   Handle thumb tabs.   ***
        If m_printStyleSheet.DisplayThumbTabs = True Then
            ' The tab starts 0.117 inside the space freed by the stylesheet's right margin.
            ' Example: print width 7.422 and pseudo margin 0.78 give a left of 6.759, then a width
            ' of 7.422 - (6.759 + 0.156) = 0.507.
            Me.shpThumb.Left = (Me.PrintWidth - Me.m_singPseudoRightMargin) + 0.117
            Me.shpThumb.Width = Me.PrintWidth - (Me.shpThumb.Left + 0.156)
            Me.shpThumb.Top = Me.shpThumb.Top + 0.0039
            Me.shpThumb.Height = Me.rtbConsTitle.Height
            Me.shpThumb.Border.BottomStyle = BorderLineStyle.ThickSolid
            Me.shpThumb.Border.LeftStyle = BorderLineStyle.ThickSolid
            Me.shpThumb.Border.RightStyle = BorderLineStyle.ThickSolid
            Me.shpThumb.Border.TopStyle = BorderLineStyle.ThickSolid

            Me.shpThumb.Text = objCons.Number
            Me.shpThumb.SelectionStart = 0 : Me.shpThumb.SelectionLength = objCons.Number.Length
            Me.shpThumb.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center
            Me.shpThumb.SelectionFont = New System.Drawing.Font(Me.rtbConsTitle.SelectionFont, System.Drawing.FontStyle.Bold)
        Else
            Me.shpThumb.Visible = False
        End If

        '' ****

        '' Prepare the work item xml document.
        m_docWIToTransform = New XmlDocument
        ' A second skeleton is built once and reused for every work item. StyleSheet comes first
        ' and WorkItem last, so Detail_Format can replace LastChild each time.
        m_docWIToTransform.LoadXml("<Schedule><StyleSheet /><WorkItem /></Schedule>")

        '' Get stylesheet. ( top level tag is "workitem").
        xmlElem = m_docWIToTransform.DocumentElement.FirstChild
        ' Three style elements are appended so the transform can format the work item itself, the
        ' property names and the property values.
        xmlElem.AppendChild(m_printStyleSheet.GetSelectedStyle("WorkItem").PopulateXmlElementAsRTFForPrinting(m_docWIToTransform.CreateElement("WorkItemStyle")))
        xmlElem.AppendChild(m_printStyleSheet.GetSelectedStyle("Property Name").PopulateXmlElementAsRTFForPrinting(m_docWIToTransform.CreateElement("PropertyNameStyle")))
        xmlElem.AppendChild(m_printStyleSheet.GetSelectedStyle("Property Value").PopulateXmlElementAsRTFForPrinting(m_docWIToTransform.CreateElement("PropertyValueStyle")))

        '' Ensure that a Work Item element is created.
        xmlElem = m_docWIToTransform.DocumentElement.LastChild
        ' This placeholder WorkItem carries the construction's number and title; Detail_Format
        ' replaces it before this document is ever transformed. The footer line is hidden by
        ' default and shown only when CashColumnTotal is above zero.
        xmlElem.SetAttribute("id", objCons.Number) : xmlElem.SetAttribute("title", objCons.Title)


        '' Set up Required column total line.
        '' Assume there are non
        Me.GroupFooter1.Visible = False

        '' If there ARE one or more required column.
        If m_printStyleSheet.CashColumnTotal > 0 Then

            '' Then SHOW total groupfooter.
            Me.GroupFooter1.Visible = True


        End If

    End Sub

#Region " ActiveReports Designer generated code "

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer. 
    'Do not modify it using the code editor.
    Public Sub InitializeReport()
        LoadLayout(Me.GetType, "BrasaRa.arSchedConstruction.rpx")
        Me.GroupHeader1 = Sections("GroupHeader1")
        Me.Detail = Sections("Detail")
        Me.GroupFooter1 = Sections("GroupFooter1")

        Me.rtbConsTitle = Me.GroupHeader1.Controls(0)
        Me.shpThumb = Me.GroupHeader1.Controls(1)
        Me.rtbWI = Me.Detail.Controls(0)

        Me.lnTotal = Me.GroupFooter1.Controls(0)
    End Sub

#End Region

    Private Sub SetMargins()
        With Me.PageSettings.Margins
            .Top = m_printStyleSheet.MarginTop * 0.39
            .Bottom = m_printStyleSheet.MarginBottom * 0.39
            .Left = m_printStyleSheet.MarginLeft * 0.39

            ' The scaled right margin is saved in both cases, because it is the margin used for
            ' sizing when thumb tabs take over the real right margin.
            m_singPseudoRightMargin = m_printStyleSheet.MarginRight * 0.39
            If m_printStyleSheet.DisplayThumbTabs = True Then
                .Right = 0.078
            Else
                .Right = m_printStyleSheet.MarginRight * 0.39
            End If
        End With
    End Sub

    Private Sub SetControlsSize()
        With Me.PageSettings
            ' Unlike the section reports, no 0.3 is subtracted here, so the tab can be positioned
            ' up to the full print width.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left
            Me.rtbConsTitle.Width = .PaperWidth - m_singPseudoRightMargin - .Margins.Left - 0.3 - Me.rtbConsTitle.Left
            Me.rtbWI.Width = .PaperWidth - m_singPseudoRightMargin - .Margins.Left - 0.3 - Me.rtbWI.Left

            '' Take into consideration the additional cash column/s.
            If m_printStyleSheet.CashColumnTotal > 0 Then
                ' Each cash column takes its scaled width off both boxes. For example, 2 columns
                ' of width 3 remove 2 × 1.17 = 2.34 from each.
                Dim intColumns As Integer = m_printStyleSheet.CashColumnTotal
                Dim singColumnWidth As Single = m_printStyleSheet.CashColumnWidth * 0.39

                '' Iterate through each additional column.
                For i As Integer = 0 To intColumns - 1
                    Me.rtbConsTitle.Width = Me.rtbConsTitle.Width - singColumnWidth
                    Me.rtbWI.Width = Me.rtbWI.Width - singColumnWidth
                Next

            End If

        End With
    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Work items are read by position, and the guard stops extra Format calls from reading
        ' past the end of the list.
        If m_intCurrent < m_lstWI.Count Then
            '' Peel off next work item.
            Dim objWI As SchedData.SDWorkItem
            objWI = m_lstWI.Item(m_intCurrent)
            m_intCurrent = m_intCurrent + 1

            '' Get rid of any pre-existing info.
            Me.rtbWI.Clear()

            Dim xmlElemWI As XmlElement : Dim xmlElem As XmlElement
            xmlElemWI = m_docWIToTransform.CreateElement("WorkItem")
            xmlElemWI.SetAttribute("id", objWI.ID)

            ' With cross references on, a non-empty RefSpecID is appended in parentheses; for
            ' example, title "Walls" with ID "A1" becomes "Walls (A1)". The bare ID is still
            ' written to the refSpecID attribute.
            If m_printStyleSheet.RefSpecCrossRefs = True AndAlso Not objWI.RefSpecID = "" Then
                xmlElemWI.SetAttribute("title", objWI.Title & " (" & objWI.RefSpecID & ")")
            Else
                xmlElemWI.SetAttribute("title", objWI.Title)
            End If

            xmlElemWI.SetAttribute("refSpecID", objWI.RefSpecID)
            ' Hidden properties are left out, and the rest become Property children in their list
            ' order.
            For Each itm As SDProperty In objWI.Props
                If itm.Hidden = False Then
                    xmlElem = m_docWIToTransform.CreateElement("Property")
                    xmlElem.SetAttribute("name", itm.Title)
                    xmlElem.SetAttribute("value", itm.Value)
                    xmlElemWI.AppendChild(xmlElem)
                End If
            Next

            '' Replace work item section with new work item element.
            m_docWIToTransform.DocumentElement.ReplaceChild(xmlElemWI, m_docWIToTransform.DocumentElement.LastChild)

            ' The ReplaceChild just above swaps out the previous WorkItem element, so the document
            ' now holds only the style elements and the current work item when it is transformed
            ' in "WorkItem" mode.
            Dim args As New XsltArgumentList : args.AddParam("DocumentElement", "", "WorkItem")
            Dim sb As New StringBuilder : Dim strWriter As New StringWriter(sb)
            Call m_xslDoc.Transform(m_docWIToTransform, args, strWriter)
            Me.rtbWI.RTF = sb.ToString
        End If
    End Sub

    Private Sub GroupFooter1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupFooter1.Format
        If m_printStyleSheet.DisplayThumbTabs = True Then
            ' With thumb tabs, the line stops 0.075 past the boundary of the pseudo right margin
            ' instead of running under the tab; otherwise it spans the full print width.
            Me.lnTotal.Width = Me.PrintWidth - Me.m_singPseudoRightMargin + 0.075
        Else
            Me.lnTotal.Width = Me.PrintWidth
        End If
    End Sub
End Class
