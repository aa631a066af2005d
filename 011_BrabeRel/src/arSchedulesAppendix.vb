' Builds a schedules appendix report from an ActiveReports layout, listing the groups and sections
' held in a caller-supplied collection of item details. The constructor loads the layout and binds
' its sections and controls by position. It then applies print margins, fonts taken from the
' specification's table-of-contents styles, and a widening of controls to fill the free page
' width. At run time DataInitialize declares four fields. Each FetchData call advances a 1-based
' index through the collection and copies one item's keys and titles into those fields until the
' index passes the end.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports MelreRix.modPublicValues

Public Class arSchedulesAppendix

	Inherits DataDynamics.ActiveReports.ActiveReport
	Private WithEvents ReportHeader As ReportHeader
	Private WithEvents PageHeader As PageHeader
    Private WithEvents GroupHeader1 As GroupHeader	    'Master Format
    Private WithEvents GroupHeader2 As GroupHeader		'Group
    Private WithEvents GroupHeader3 As GroupHeader		'Section
    Private WithEvents Detail As Detail
    Private WithEvents GroupFooter3 As GroupFooter
    Private WithEvents GroupFooter2 As GroupFooter
    Private WithEvents GroupFooter1 As GroupFooter
    Private WithEvents PageFooter As PageFooter
    Private WithEvents ReportFooter As ReportFooter

    Private txtTOC As TextBox
    Private lblPage As Label
    Private lblTitle As Label
    Private Line1 As Line
    Private txtGroupKey As TextBox
    Private txtGroupTitle As TextBox
    Private txtPgNumber1 As TextBox
    Private txtPgNumber2 As TextBox
    Private txtSectionTitle As TextBox
    Private txtSectionKey As TextBox

    ''' <summary>
    ''' Items read by FetchData, indexed from 1 as a VB Collection; when Nothing, the report
    ''' produces no records.
    ''' </summary>
    Private m_colSchedulesToPrint As Collection
    Private m_objPrintOptions As clsPrintOptions
    Private m_objSpecification As SpecData2.Specification

    Private m_nPageOffset As Integer = 0
    ''' <summary>
    ''' Position of the last item fetched; 0 before the first fetch, so the first MoveToNextItem
    ''' moves it to 1.
    ''' </summary>
    Private m_nIndex As Integer = 0

    <CLSCompliant(False)> Public Sub New(ByVal objSpecification As SpecData2.Specification, Optional ByVal colSchedulesToPrint As Collection = Nothing, Optional ByVal objPrintOptions As clsPrintOptions = Nothing)
		MyBase.New()

		' The layout must be loaded before InitializeCustom, whose margin, styling and sizing
		' steps use the sections, controls and style sheet bound here.
		InitializeReport()
        InitializeCustom(objSpecification, colSchedulesToPrint, objPrintOptions)
	End Sub

    Public Sub InitializeReport()
        ' The layout is read as an embedded resource located relative to this type.
        Me.LoadLayout(Me.GetType, "BrabeRel.arSchedulesAppendix.rpx")

        Me.ReportHeader = CType(Me.Sections("ReportHeader"), ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), GroupHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), GroupHeader)
        Me.GroupHeader3 = CType(Me.Sections("GroupHeader3"), GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), Detail)
        Me.GroupFooter3 = CType(Me.Sections("GroupFooter3"), GroupFooter)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), ReportFooter)

        ' Controls are taken by their position in each section, so reordering controls in the
        ' layout file would make these casts fail or bind the wrong control.
        Me.txtTOC = CType(Me.GroupHeader1.Controls(0), TextBox)
        Me.lblPage = CType(Me.GroupHeader1.Controls(1), Label)
        Me.lblTitle = CType(Me.GroupHeader1.Controls(2), Label)
        Me.Line1 = CType(Me.GroupHeader1.Controls(3), Line)

        Me.txtGroupKey = CType(Me.GroupHeader2.Controls(0), TextBox)
        Me.txtGroupTitle = CType(Me.GroupHeader2.Controls(1), TextBox)
        Me.txtPgNumber1 = CType(Me.GroupHeader2.Controls(2), TextBox)
        Me.txtPgNumber2 = CType(Me.GroupHeader3.Controls(0), TextBox)
        Me.txtSectionTitle = CType(Me.GroupHeader3.Controls(1), TextBox)
        Me.txtSectionKey = CType(Me.GroupHeader3.Controls(2), TextBox)

    End Sub
    Private Sub InitializeCustom(ByVal objSpecification As SpecData2.Specification, Optional ByVal colSchedulesToPrint As Collection = Nothing, Optional ByVal objPrintOptions As clsPrintOptions = Nothing)
        m_objSpecification = objSpecification
        m_objPrintOptions = objPrintOptions
        m_colSchedulesToPrint = colSchedulesToPrint
        Me.m_nIndex = 0

        ' Margins are set before SetControlsSize because the free width it computes is reckoned
        ' from them.
        Me.SetMargins()
        Me.SetStyles()
        Me.SetControlsSize()
    End Sub
    Private Sub SetMargins()
        ' Without print options the layout's own margins are kept.
        If m_objPrintOptions Is Nothing Then Exit Sub
        With PageSettings.Margins
            'Convert Twips to Inch   1 Inch = 1440 Twip
            .Top = m_objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Bottom = m_objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub

    Private Sub SetControlsSize()
        With PageSettings
            ' Free width is the paper width less 0.3 inch, less both margins and the current print
            ' width; e.g. 8.5 inch paper, 1 inch margins and a 6 inch print width give 8.2 - 8 =
            ' 0.2.
            Dim nAvailWidth As Single = CSng(((.PaperWidth - 0.3) - (.Margins.Right + .Margins.Left + Me.PrintWidth)))

            ' Width only grows: when the content already fills or exceeds the space, nothing is
            ' changed.
            If nAvailWidth > 0 Then
                Me.PrintWidth += nAvailWidth
                ' The table-of-contents box is set to the whole new print width rather than
                ' growing by the increment.
                Me.txtTOC.Width = Me.PrintWidth
                Me.Line1.Size = New System.Drawing.SizeF(Line1.Width + nAvailWidth, Line1.Height)
                Me.txtGroupTitle.Width += nAvailWidth
                Me.txtSectionTitle.Width += nAvailWidth
                ' The page label and page-number boxes shift right by the same amount so they stay
                ' at the right edge while the title boxes stretch.
                Me.lblPage.Left += nAvailWidth
                Me.txtPgNumber1.Left += nAvailWidth
                Me.txtPgNumber2.Left += nAvailWidth
            End If
        End With

    End Sub

    'Sets the style of the fields in the report.
    Private Sub SetStyles()
        Dim i As Integer, R As Integer, G As Integer, B As Integer
        Dim objFormat As SpecData2.CharFormat = Nothing
        Dim strStyleName As String = ""

        ' Each layout style is matched by name to one of the specification's table-of-contents
        ' character formats.
        For i = 0 To Me.StyleSheet.Count - 1
            If Me.StyleSheet.Item(i).Name = "AppendixTitleBar" Then
                strStyleName = "AppendixTitleBar"
                objFormat = m_objSpecification.StyleSheet.TOCtitleStyle
            ElseIf Me.StyleSheet.Item(i).Name = "AppendixHeading" Then
                strStyleName = "AppendixHeading"
                objFormat = m_objSpecification.StyleSheet.TOCtitleBarStyle

            ElseIf Me.StyleSheet.Item(i).Name = "GroupKey" Then
                strStyleName = "GroupKey"
                objFormat = m_objSpecification.StyleSheet.TOCgroupStyle

            ElseIf Me.StyleSheet.Item(i).Name = "SectionKey" Then
                strStyleName = "SectionKey"
                objFormat = m_objSpecification.StyleSheet.TOCworksectionStyle
            End If

            ' The style is looked up by the matched name, so the format lands on that named style
            ' even when item i is a different style.
            If strStyleName <> "" AndAlso Not objFormat Is Nothing Then
                With Me.StyleSheet.Item(strStyleName)
                    .FontName = objFormat.Font
                    ' FontSize is divided by 20, treating it as twentieths of a point: 240 becomes
                    ' 12.
                    .FontSize = objFormat.FontSize / 20
                    .FontBold = objFormat.Bold
                    .FontItalic = objFormat.Italic
                    .FontStrikeThrough = objFormat.Strikeout
                    .FontUnderline = objFormat.Underline
                    ' GetColorCodeToRGB fills R, G and B from the stored colour code; FromArgb
                    ' with three values gives an opaque colour.
                    GetColorCodeToRGB(objFormat.Color, R, G, B)
                    .ForeColor = System.Drawing.Color.FromArgb(R, G, B)
                End With
            End If
        Next
    End Sub



    'Adds the fields of the report. Only the summary information
    'is set here, the details are handled by the FetchData event.
    Private Sub arSchedulesAppendix_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' FetchData writes to these four names, so they are declared here once before the first
        ' record.
        Me.Fields.Add("GroupKey")
        Me.Fields.Add("GroupTitle")
        Me.Fields.Add("SectionKey")
        Me.Fields.Add("SectionTitle")

        ' Empty initial values give the bound controls something to show before any item has set
        ' them.
        Me.Fields("GroupKey").Value = ""
        Me.Fields("GroupTitle").Value = ""
        Me.Fields("SectionKey").Value = ""
        Me.Fields("SectionTitle").Value = ""
    End Sub

    Private Sub arSchedulesAppendix_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        Dim objItemDetails As clsItemDetails
        ' The report ends once MoveToNextItem reports that the index has passed the last item.
        eArgs.EOF = Not Me.MoveToNextItem()

        If Not eArgs.EOF Then
            objItemDetails = m_colSchedulesToPrint.Item(m_nIndex)
            If Not objItemDetails Is Nothing Then
                With objItemDetails
                    'Get only the prefix key, in case there's a number (EX:  D34356.25:4003)
                    Dim strGroupKey As String = .GroupKey
                    Dim strSectionKey As String = .SectionKey
                    ' The keys are reduced on local copies, so the item's own GroupKey and
                    ' SectionKey are left as they are.
                    GetScheduleDisplayKey(strGroupKey)
                    GetScheduleDisplayKey(strSectionKey)

                    ' Group fields change only for items with a group title; otherwise they keep
                    ' the values of the last item that had one, so later items repeat that group's
                    ' key and title.
                    If .GroupTitle <> "" Then
                        Me.Fields("GroupKey").Value = strGroupKey
                        Me.Fields("GroupTitle").Value = .GroupTitle
                    End If

                    Select Case .ItemType
                        ' A group row blanks the section fields with a space and restores the
                        ' section key colour from the style sheet, undoing the white set by an
                        ' earlier section row.
                        Case clsItemDetails.ItemTypes.Group
                            Me.txtSectionKey.ForeColor = CType(Me.StyleSheet("SectionKey").ForeColor, System.Drawing.Color)
                            Me.Fields("SectionKey").Value = " "
                            Me.Fields("SectionTitle").Value = " "
                        Case clsItemDetails.ItemTypes.Section
                            ' A section row paints the key box white and shows the joined key,
                            ' e.g. group key A and section key 12 give A12.
                            Me.txtSectionKey.ForeColor = System.Drawing.Color.White
                            Me.Fields("SectionKey").Value = strGroupKey & strSectionKey
                            Me.Fields("SectionTitle").Value = .SectionTitle
                    End Select
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Advances before checking, so with Count 3 indices 1, 2 and 3 return True and the fourth call
    ''' returns False; an empty or Nothing collection ends at the first call.
    ''' </summary>
    Private Function MoveToNextItem() As Boolean
        Me.m_nIndex += 1
        If Not m_colSchedulesToPrint Is Nothing Then
            If Me.m_nIndex > m_colSchedulesToPrint.Count Then
                Return False
            End If
        Else
            Return False
        End If

        Return True

    End Function

End Class
