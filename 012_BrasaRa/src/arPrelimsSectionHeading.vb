' Builds a report page for one preliminary section: an XSL transform turns the section XML into a
' rich-text title, an optional bordered thumb tab shows the section key, and one detail row is
' printed per clause ID. The constructor stores the style sheet and transform, then sets margins
' before sizing controls, because the sizing reads the margins. ReInitalise must run before the
' report is generated, since it supplies the section, the title and the list of clause IDs.
' Detail_Format then reads that list in order through a shared index, one clause per detail row.
Imports System
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports DataDynamics.ActiveReports.Toc
Imports SchedData
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Xsl


Public Class arPrelimsSectionHeading
    Inherits ActiveReport

    ''' <summary>
    ''' Shared by the title and the clause rendering; the DocumentElement parameter selects which
    ''' output the transform produces.
    ''' </summary>
    Private m_xslDoc As XslCompiledTransform
    ''' <summary>
    ''' Position in m_lstSubSects of the next clause to print; Detail_Format advances it by one on
    ''' each format.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_lstSubSects As List(Of String)
    Private m_objSection As clsPrelimSection
    Private m_printStyleSheet As clsPrintStyleSheet
    ''' <summary>
    ''' The style sheet's right margin scaled by 0.39. It is kept apart from the page margin
    ''' because, with thumb tabs, the page margin is set very small and text widths subtract this
    ''' value instead.
    ''' </summary>
    Private m_singPseudoRightMargin As Single

    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByRef sSheet As clsPrintStyleSheet)
        MyBase.New()
        Me.InitializeReport()
        m_printStyleSheet = sSheet
        m_xslDoc = xslDoc
        ' SetMargins must come first, because SetControlsSize reads both Margins and
        ' m_singPseudoRightMargin.
        SetMargins()
        SetControlsSize()

    End Sub


    Public Sub InitializeReport()
        ' The section and control lookups below depend on the names and control order inside this
        ' embedded layout.
        LoadLayout(Me.GetType, "BrasaRa.arPrelimsSectionHeading.rpx")
        ' - for auto generated code in SectionReport Designer
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)

        ' Controls are fetched by index, so reordering controls in the layout would cast the wrong
        ' control or fail.
        Me.rtbTitle = CType(Me.GroupHeader1.Controls.Item(0), DataDynamics.ActiveReports.RichTextBox)
        Me.shpThumb = CType(Me.GroupHeader1.Controls.Item(1), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbClause = CType(Me.Detail.Controls.Item(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbClauseID = CType(Me.Detail.Controls.Item(1), DataDynamics.ActiveReports.RichTextBox)

    End Sub

#Region " ActiveReports Designer generated code "

    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing

#End Region

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format


        Dim strClauseKey As String
        Dim bClauseTitle As Boolean
        Dim xClauseNode As XmlElement


        ' Once every clause ID has been used, the format does nothing further.
        If m_intCurrent < m_lstSubSects.Count Then
            strClauseKey = m_lstSubSects(m_intCurrent)
            m_intCurrent += 1
            'Grab the subsect to print
           
            Dim xDoc As XmlDocument = m_objSection.GetNamedClauseFromID(strClauseKey)


            bClauseTitle = False

            ' A heading attribute of "1" marks the clause as a title, which changes the transform
            ' mode below.
            xClauseNode = CType(xDoc.SelectSingleNode("//Clause"), XmlElement)
            If Not xClauseNode Is Nothing Then
                If xClauseNode.GetAttribute("heading") = "1" Then
                    bClauseTitle = True
                End If
            End If

            Me.rtbClauseID.Clear()
            Dim strID As String = ""
            ' Strips the space-free section key plus "/" from the clause key. For example, section
            ' key "A 1" and clause key "A1/3.2" give "3.2". A key without that prefix becomes "",
            ' so no ID is printed.
            Dim strKey As String = xDoc.SelectSingleNode("//Clause/@key").InnerText
            If strKey <> "" Then
                If strKey.Contains(m_objSection.SectionKey.Replace(" ", "") & "/") Then
                    strKey = strKey.Replace(m_objSection.SectionKey.Replace(" ", "") & "/", "")
                Else
                    strKey = ""
                End If
            End If
            ' The ID's RTF is built by hand from the clause style: its FontFamily goes into the
            ' font table, and the key sits between the style's open and close tag text.
            strID = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057"
            strID &= "{\fonttbl{\f0\fcharset0 " & xDoc.SelectSingleNode("//ClauseStyle/OpenTags/@FontFamily").InnerText & ";}}"
            strID &= "\viewkind4\pard\f0 " & xDoc.SelectSingleNode("//ClauseStyle/OpenTags").InnerText & strKey & " "
            strID &= xDoc.SelectSingleNode("//ClauseStyle/CloseTags").InnerText & "\par}"
            ' The ID box was cleared above, so it stays empty when there is no key.
            If strKey <> "" Then
                Me.rtbClauseID.RTF = strID
            End If

            Me.rtbClause.Clear()


            Dim Params As New XsltArgumentList()

            ' If the ID is printed separately or the clause is a heading, SubSectionTitle is used;
            ' otherwise the transform is asked for SubSectionTitleAndKey.
            If strKey <> "" OrElse bClauseTitle Then
                Params.AddParam("DocumentElement", "", "SubSectionTitle")
            Else
                Params.AddParam("DocumentElement", "", "SubSectionTitleAndKey")
            End If
            Dim sb As New StringBuilder
            Dim sw As New StringWriter(sb)

            Try
                ' Before the transform, text fragments whose value starts with a non-uppercase
                ' character other than "-" get slbb="1". For example, "and more" and "3 items" are
                ' marked, while "The" and "-x" are not. This changes xDoc itself.
                For Each xNode As XmlElement In xDoc.SelectNodes("//Frag[@type='T']")
                    If xNode.GetAttribute("value").Length > 0 AndAlso Not Char.IsUpper(xNode.GetAttribute("value").Chars(0)) Then
                        If Not xNode.GetAttribute("value").Chars(0) = "-" Then
                            xNode.SetAttribute("slbb", "1")
                        End If
                    End If
                Next
            Catch ex As Exception
                'do nothing - probably just mixing heading (in the text box) & subsections
            End Try
            ' The RTF output is collected in sb through sw.
            m_xslDoc.Transform(xDoc, Params, sw)
            Me.rtbClause.RTF = sb.ToString


        End If

    End Sub

    Private rtbTitle As DataDynamics.ActiveReports.RichTextBox
    Private shpThumb As DataDynamics.ActiveReports.RichTextBox
    Private rtbClause As DataDynamics.ActiveReports.RichTextBox
    Private rtbClauseID As DataDynamics.ActiveReports.RichTextBox

    ''' <summary>
    ''' Prepares the report for one section: it renders the title, sets up or hides the thumb tab,
    ''' and binds the clause list.
    ''' </summary>
    Friend Sub ReInitalise(ByVal objSection As clsPrelimSection)

        m_objSection = objSection

        rtbTitle.Clear()

        Dim Params As New XsltArgumentList()
        Params.AddParam("DocumentElement", "", "SectionTitle")
        Dim sb As New StringBuilder
        Dim sw As New StringWriter(sb)
        ' The title is transformed from the whole section XML in SectionTitle mode.
        m_xslDoc.Transform(objSection.SectionXML, Params, sw)
        Me.rtbTitle.RTF = sb.ToString

        'blank out the shading text box
        If m_printStyleSheet.DisplayThumbTabs Then
            ' Places the tab past the pseudo right margin. For example, with PrintWidth 7.5 and a
            ' pseudo margin of 0.78, Left is 6.837 and Width is 7.5 - 6.993 = 0.507.
            Me.shpThumb.Left = Me.PrintWidth - m_singPseudoRightMargin + 0.117
            Me.shpThumb.Width = Me.PrintWidth - (Me.shpThumb.Left + 0.156)
            Me.shpThumb.Top = Me.shpThumb.Top + 0.0039
            ' The tab takes the title's height so it lines up with the heading.
            Me.shpThumb.Height = Me.rtbTitle.Height
            Me.shpThumb.Border.MarginsInPoints(3, 3)

            Me.shpThumb.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid
            Me.shpThumb.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid
            Me.shpThumb.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid
            Me.shpThumb.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.ThickSolid

            Me.shpThumb.Text = objSection.SectionKey
            ' The whole key is selected so centring and bold, taken from the title's font, apply
            ' to all of it.
            Me.shpThumb.SelectionStart = 0
            Me.shpThumb.SelectionLength = objSection.SectionKey.Length
            Me.shpThumb.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center
            Me.shpThumb.SelectionFont = New System.Drawing.Font(rtbTitle.SelectionFont, FontStyle.Bold)
        Else
            Me.shpThumb.Visible = False
        End If

        m_lstSubSects = New List(Of String)

        m_lstSubSects = objSection.ListOfClauseIDsToPrint



        ' The list data source produces one Detail per clause ID; Detail_Format reads
        ' m_lstSubSects directly rather than bound fields.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstSubSects)

        Me.Detail.KeepTogether = False

        'get the first style
        Dim xFirstStyleNode As XmlElement = CType(objSection.SectionXML.SelectSingleNode("//ClauseStyle"), XmlElement)
        If xFirstStyleNode IsNot Nothing AndAlso xFirstStyleNode.GetAttribute("NoLineBreak") = "True" Then
            Me.Detail.KeepTogether = True
        End If

    End Sub

    Private Sub SetMargins()

        Dim m As DataDynamics.ActiveReports.Document.Margins

        m = Me.PageSettings.Margins

        ' All margins are the style sheet values scaled by 0.39.
        m.Top = m_printStyleSheet.MarginTop * 0.39
        m.Bottom = m_printStyleSheet.MarginBottom * 0.39
        m.Left = m_printStyleSheet.MarginLeft * 0.39

        'store the amount added to the right marg to the section - subtract it from text width etc and draw the line with this taken into account
        m_singPseudoRightMargin = m_printStyleSheet.MarginRight * 0.39

        ' With thumb tabs, the right page margin is only 78/1000, so the printable width reaches
        ' near the paper edge and leaves room for the tab.
        If m_printStyleSheet.DisplayThumbTabs Then
            'Don't add right margin as we are extending (simulating bleed) section beyond the actual page
            m.Right = 78 / 1000

        Else
            'The right margin is not simulated bleed - all sections are printed on the correct page
            'so set the right margin to the value in the style sheet
            m.Right = m_printStyleSheet.MarginRight * 0.39

        End If
        m = Nothing


    End Sub

    Private Sub SetControlsSize()

        Dim pageinfo As DataDynamics.ActiveReports.PageSettings = Me.PageSettings

        ' PrintWidth uses the real page margins, while the text boxes below subtract the pseudo
        ' right margin plus a further 0.1.
        Me.PrintWidth = pageinfo.PaperWidth - pageinfo.Margins.Right - pageinfo.Margins.Left
        Dim counter As Integer
        ' Example: paper 8.27, pseudo margin 0.78, left margin 0.78 and Left 0 give 8.27 - 0.78 -
        ' 0.78 - 0.1 = 6.61.
        Me.rtbTitle.Width = pageinfo.PaperWidth - m_singPseudoRightMargin - pageinfo.Margins.Left - 0.1 - Me.rtbTitle.Left
        Me.rtbClause.Width = pageinfo.PaperWidth - m_singPseudoRightMargin - pageinfo.Margins.Left - 0.1 - Me.rtbClause.Left

        ' Each cash column narrows both boxes by CashColumnWidth * 0.39. For example, two columns
        ' of width 2 remove 0.78 each, 1.56 in total.
        If m_printStyleSheet.CashColumnTotal > 0 Then
            Dim totals As Integer = m_printStyleSheet.CashColumnTotal
            Dim wid As Single = m_printStyleSheet.CashColumnWidth * 0.39
            For counter = 0 To totals - 1
                Me.rtbClause.Width = Me.rtbClause.Width - wid
                Me.rtbTitle.Width = Me.rtbTitle.Width - wid
            Next
        End If

        ' Only the title width is truncated to two decimals, for example 6.6149 becomes 6.61.
        Me.rtbTitle.Width = System.Math.Truncate(Me.rtbTitle.Width * 100) / 100

        pageinfo = Nothing


    End Sub

End Class
