' Prints one construction as an ActiveReports report: a group header holds the construction title,
' rendered to RTF through an XSL transform, and one detail band is printed per work item, rendered
' the same way. The constructor applies margins and control widths from the print style sheet,
' chooses which work items to list, and builds the title RTF. It also prepares two reusable XML
' documents, one styled for the requested trade and one for other trades. Detail_Format then walks
' the list with a running index, puts the current work item into the matching document and
' transforms it.
Imports System.Xml
Imports System.IO
Imports System.Text

Public Class arTradesConstruction
    Inherits DataDynamics.ActiveReports.ActiveReport

    Private m_xslDoc As System.Xml.Xsl.XslCompiledTransform
    ''' <summary>
    ''' Index of the next work item Detail_Format renders; it only moves forward, so a report
    ''' instance walks its list once.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_objCons As SchedData.SDConstruction
    Private m_printStyleSheet As SchedData.clsPrintStyleSheet

    Private m_lstWI As List(Of SchedData.SDWorkItem)

    Private m_docWIToTransform As XmlDocument
    Private m_docNRWIToTransform As XmlDocument

    Private m_strTradeName As String

    ''' <summary>
    ''' Right margin used for the layout, kept apart from the real page margin because thumb tabs
    ''' shrink the real one to leave a strip for the tab.
    ''' </summary>
    Private m_singPseudoRightMargin As Single

    Public Sub New(ByRef xslDoc As System.Xml.Xsl.XslCompiledTransform, ByRef sSheet As SchedData.clsPrintStyleSheet, ByVal objCons As SchedData.SDConstruction, ByVal strTradeName As String)
        MyBase.New()

        ' Order matters: InitializeReport binds the controls, and SetMargins stores
        ' m_singPseudoRightMargin, which SetControlsSize then reads.
        Call InitializeReport()

        m_printStyleSheet = sSheet
        m_strTradeName = strTradeName

        m_xslDoc = xslDoc

        m_objCons = objCons

        'Handle margins
        Call SetMargins()

        'Handle control widths
        Call SetControlsSize()

        m_lstWI = New List(Of SchedData.SDWorkItem)

        ' With non-requested trades hidden, only W1 and items whose trade name matches are kept,
        ' so an item with no trade is dropped unless it is W1; otherwise the construction's whole
        ' list is used.
        If m_printStyleSheet.HideNRTrades = True Then
            'only add WI's that belong to this trade
            'AND W1, if someone doesn't have a trade assigned
            'then put in the generic one for now
            For Each objWI As SchedData.SDWorkItem In objCons.WorkItems
                If objWI.ID = "W1" OrElse (objWI.Trade IsNot Nothing AndAlso _
                                            objWI.Trade.Name = strTradeName) Then
                    Call m_lstWI.Add(objWI)
                End If
            Next
        Else
            m_lstWI = objCons.WorkItems
        End If


        ' The data source sets how many detail bands are formatted, while Detail_Format takes the
        ' item itself from m_lstWI by index.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstWI)

        Me.rtbConsTitle.Clear()

        'Print Construction info
        Dim objConstructionDocument As XmlDocument
        Dim objRoot As XmlElement
        Dim xslArgList As New System.Xml.Xsl.XsltArgumentList
        'added parameter transform to print specific content
        xslArgList.AddParam("DocumentElement", "", "Construction")

        objConstructionDocument = New XmlDocument

        ' StyleSheet must stay first and Construction last, because the steps below reach them
        ' through FirstChild and LastChild.
        objConstructionDocument.LoadXml("<Schedule><StyleSheet /><Construction /></Schedule>")

        objRoot = objConstructionDocument.DocumentElement.FirstChild

        With objRoot
            .AppendChild(m_printStyleSheet.GetSelectedStyle("Construction").PopulateXmlElementAsRTFForPrinting(objConstructionDocument.CreateElement("ConstructionStyle")))
        End With

        objRoot = objConstructionDocument.DocumentElement.LastChild

        With objRoot
            .SetAttribute("number", objCons.Number)
            .SetAttribute("title", objCons.Title)
        End With

        Dim sb As New StringBuilder
        Dim sw As New StringWriter(sb)

        m_xslDoc.Transform(objConstructionDocument, xslArgList, sw)

        rtbConsTitle.RTF = sb.ToString


        If m_printStyleSheet.DisplayThumbTabs = True Then
            ' In thumb mode PrintWidth includes the tab strip. The tab starts 0.117 past the
            ' pseudo margin and stops 0.156 short of the print width; with PrintWidth 8.0 and
            ' margin 0.39, Left is 7.727 and Width is 0.117.
            shpThumb.Left = PrintWidth - m_singPseudoRightMargin + 0.117
            shpThumb.Width = PrintWidth - (shpThumb.Left + 0.156)
            shpThumb.Top += 0.0039
            shpThumb.Height = Me.rtbConsTitle.Height
            shpThumb.Border.MarginsInPoints(3, 3)
            shpThumb.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid
            shpThumb.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid
            shpThumb.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid
            shpThumb.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid
            shpThumb.Text = objCons.Number
            ' Selecting the whole number applies right alignment and a bold copy of the title's
            ' selection font to all of it.
            shpThumb.SelectionStart = 0
            shpThumb.SelectionLength = objCons.Number.Length
            shpThumb.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            shpThumb.SelectionFont = New Font(rtbConsTitle.SelectionFont, FontStyle.Bold)
        Else
            shpThumb.Visible = False
        End If

        ' Reusable document for work items in the requested trade; the styles stay, while
        ' Detail_Format swaps the WorkItem child for each band, so the attributes set here are
        ' only placeholders.
        m_docWIToTransform = New XmlDocument
        m_docWIToTransform.LoadXml("<Schedule><StyleSheet /><WorkItem /></Schedule>")

        objRoot = m_docWIToTransform.DocumentElement.FirstChild

        With objRoot
            .AppendChild(m_printStyleSheet.GetSelectedStyle("WorkItem").PopulateXmlElementAsRTFForPrinting(m_docWIToTransform.CreateElement("WorkItemStyle")))
            .AppendChild(m_printStyleSheet.GetSelectedStyle("Property Name").PopulateXmlElementAsRTFForPrinting(m_docWIToTransform.CreateElement("PropertyNameStyle")))
            .AppendChild(m_printStyleSheet.GetSelectedStyle("Property Value").PopulateXmlElementAsRTFForPrinting(m_docWIToTransform.CreateElement("PropertyValueStyle")))
        End With

        objRoot = m_docWIToTransform.DocumentElement.LastChild

        With objRoot
            .SetAttribute("id", objCons.Number)
            .SetAttribute("title", objCons.Title)
        End With

        'Now building the xmldoc for NR WIs
        m_docNRWIToTransform = New XmlDocument
        m_docNRWIToTransform.LoadXml("<Schedule><StyleSheet /><WorkItem /></Schedule>")

        objRoot = m_docNRWIToTransform.DocumentElement.FirstChild

        With objRoot
            .AppendChild(m_printStyleSheet.GetSelectedStyle("NR WorkItem").PopulateXmlElementAsRTFForPrinting(m_docNRWIToTransform.CreateElement("WorkItemStyle")))
            .AppendChild(m_printStyleSheet.GetSelectedStyle("NR Property Name").PopulateXmlElementAsRTFForPrinting(m_docNRWIToTransform.CreateElement("PropertyNameStyle")))
            .AppendChild(m_printStyleSheet.GetSelectedStyle("NR Property Value").PopulateXmlElementAsRTFForPrinting(m_docNRWIToTransform.CreateElement("PropertyValueStyle")))
        End With

        objRoot = m_docNRWIToTransform.DocumentElement.LastChild

        With objRoot
            .SetAttribute("id", objCons.Number)
            .SetAttribute("title", objCons.Title)
        End With

        ' The footer holds only the total line and is shown just when cash columns are configured.
        GroupFooter1.Visible = False

        If m_printStyleSheet.CashColumnTotal > 0 Then
            GroupFooter1.Visible = True
        End If

    End Sub

#Region " ActiveReports Designer generated code "

    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
	Private rtbConsTitle As DataDynamics.ActiveReports.RichTextBox
	Private shpThumb As DataDynamics.ActiveReports.RichTextBox
	Private rtbWI As DataDynamics.ActiveReports.RichTextBox
	Private lnTotal As DataDynamics.ActiveReports.Line

	'NOTE: The following procedure is required by the ActiveReports Designer
	'It can be modified using the ActiveReports Designer.
	'Do not modify it using the code editor.
	Public Sub InitializeReport()
		Me.LoadLayout(Me.GetType, "BrasaRa.arTradesConstruction.rpx")
		Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
		Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
		Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
		Me.rtbConsTitle = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.RichTextBox)
		Me.shpThumb = CType(Me.GroupHeader1.Controls(1), DataDynamics.ActiveReports.RichTextBox)
		Me.rtbWI = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.RichTextBox)
		Me.lnTotal = CType(Me.GroupFooter1.Controls(0), DataDynamics.ActiveReports.Line)
	End Sub

#End Region

    Private Sub SetMargins()

        With MyBase.PageSettings.Margins

            ' Style sheet margins are scaled by 0.39, the same factor applied to the cash column
            ' width; a value of 2.5 becomes 0.975.
            .Top = m_printStyleSheet.MarginTop * 0.39
            .Bottom = m_printStyleSheet.MarginBottom * 0.39
            .Left = m_printStyleSheet.MarginLeft * 0.39
            m_singPseudoRightMargin = m_printStyleSheet.MarginRight * 0.39
            ' With thumb tabs the real right margin narrows to 0.078 so the tab can print beyond
            ' the pseudo margin; layout widths still use the pseudo margin.
            If m_printStyleSheet.DisplayThumbTabs = True Then
                .Right = 0.078
            Else
                .Right = m_printStyleSheet.MarginRight * 0.39
            End If

        End With

    End Sub

    Private Sub SetControlsSize()

        With MyBase.PageSettings

            ' PrintWidth comes from the real margins, so in thumb mode it reaches into the tab
            ' strip.
            MyBase.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left

            ' Text boxes end 0.3 inside the pseudo margin; paper 8.5 with both margins 0.975 and
            ' Left 0 gives 8.5 − 0.975 − 0.975 − 0.3 = 6.25.
            rtbConsTitle.Width = .PaperWidth - m_singPseudoRightMargin - .Margins.Left - 0.3 - rtbConsTitle.Left
            rtbWI.Width = .PaperWidth - m_singPseudoRightMargin - .Margins.Left - 0.3 - rtbWI.Left

            If m_printStyleSheet.CashColumnTotal > 0 Then
                Dim intColumnCount As Integer = m_printStyleSheet.CashColumnTotal
                Dim singColWidth As Single = m_printStyleSheet.CashColumnWidth * 0.39

                ' Each cash column takes its scaled width off both boxes, so two columns of width
                ' 1.0 remove 0.78 in total.
                For intCt As Integer = 0 To intColumnCount - 1
                    rtbConsTitle.Width = rtbConsTitle.Width - singColWidth
                    rtbWI.Width = rtbWI.Width - singColWidth
                Next
            End If

        End With

    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        ' Once every listed item has been rendered, further format calls leave the band unchanged.
        If m_intCurrent < m_lstWI.Count Then

            Dim objWI As SchedData.SDWorkItem = m_lstWI(m_intCurrent)
            m_intCurrent += 1

            Me.rtbWI.Clear()

            Dim objNode As XmlElement
            Dim objRoot As XmlElement

            Dim bInRequestedTrade As Boolean

            ' Same test as the constructor's filter; when HideNRTrades is off, items outside the
            ' trade go through the NR document and its styles.
            If objWI.ID = "W1" OrElse (objWI.Trade IsNot Nothing AndAlso _
                                            objWI.Trade.Name = m_strTradeName) Then
                bInRequestedTrade = True
                objRoot = m_docWIToTransform.CreateElement("WorkItem")
            Else
                bInRequestedTrade = False
                objRoot = m_docNRWIToTransform.CreateElement("WorkItem")
            End If

            objRoot.SetAttribute("id", objWI.ID)

            ' With cross references on, a work item titled Framing with RefSpecID 06100 prints as
            ' "Framing (06100)"; an empty RefSpecID leaves the plain title. The refSpecID
            ' attribute is written either way.
            If m_printStyleSheet.RefSpecCrossRefs = True Then
                If objWI.RefSpecID <> "" Then
                    objRoot.SetAttribute("title", objWI.Title & " (" & objWI.RefSpecID & ")")
                Else
                    objRoot.SetAttribute("title", objWI.Title)
                End If
            Else
                objRoot.SetAttribute("title", objWI.Title)
            End If

            objRoot.SetAttribute("refSpecID", objWI.RefSpecID)

            For Each objProp As SchedData.SDProperty In objWI.Props
                ' Hidden properties are left out of the printed item.
                If objProp.Hidden = False Then
                    If bInRequestedTrade = True Then
                        ' Elements are created by the document they will be inserted into, as
                        ' ReplaceChild and AppendChild require.
                        objNode = m_docWIToTransform.CreateElement("Property")
                    Else
                        objNode = m_docNRWIToTransform.CreateElement("Property")
                    End If

                    objNode.SetAttribute("name", objProp.Title)
                    objNode.SetAttribute("value", objProp.Value)
                    objRoot.AppendChild(objNode)
                End If
            Next

            If bInRequestedTrade = True Then
                ' Replacing the last child keeps each document at StyleSheet plus exactly one
                ' WorkItem, dropping the previous band's item.
                m_docWIToTransform.DocumentElement.ReplaceChild(objRoot, m_docWIToTransform.DocumentElement.LastChild)
            Else
                m_docNRWIToTransform.DocumentElement.ReplaceChild(objRoot, m_docNRWIToTransform.DocumentElement.LastChild)
            End If

            ' A fresh writer per band keeps each item's RTF separate from the last.
            Dim xslArgList As New System.Xml.Xsl.XsltArgumentList
            'parameter is added to print specific content
            xslArgList.AddParam("DocumentElement", "", "WorkItem")

            Dim sb As New StringBuilder
            Dim sw As New StringWriter(sb)

            If bInRequestedTrade = True Then
                m_xslDoc.Transform(m_docWIToTransform, xslArgList, sw)
            Else
                m_xslDoc.Transform(m_docNRWIToTransform, xslArgList, sw)
            End If

            rtbWI.RTF = sb.ToString

        End If

    End Sub

    Private Sub GroupFooter1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupFooter1.Format

        ' The total line runs from its left edge to 0.075 past the pseudo right margin.
        Me.lnTotal.Width = PrintWidth - m_singPseudoRightMargin + 0.075

    End Sub

End Class
