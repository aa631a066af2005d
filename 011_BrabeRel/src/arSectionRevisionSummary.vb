' Builds a section revision summary report that lists a code, purpose and date for each item of a
' caller-supplied collection. The constructor loads the layout and binds its sections and controls
' by position. It then applies the revision character format, the print margins and a widening of
' the columns to fill free page width, in that order. DataInitialize declares three fields. Each
' FetchData call advances a 1-based index through the collection and copies one item's revision
' values into them until the index passes the end.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Public Class arSectionRevisionSummary
	Inherits DataDynamics.ActiveReports.ActiveReport
	Private WithEvents PageHeader As PageHeader
	Private WithEvents GroupHeader2 As GroupHeader
	Private WithEvents Detail As Detail
	Private WithEvents GroupFooter2 As GroupFooter
	Private WithEvents PageFooter As PageFooter


    Private lblRevisionOrNumber As Label
    Private lblSectionOrClauses As Label
    Private lblNotesOrClause As Label

    Private txtRevisionCode As TextBox
    Private txtRevisionTitle As TextBox
    Private txtRevisionDate As TextBox

    ''' <summary>
    ''' Items read by FetchData, indexed from 1; a Nothing collection yields no records.
    ''' </summary>
    Private m_colSectionRevisionSummary As Collection
	''' <summary>
	''' Index of the last item fetched, starting at 0 so the first fetch reads item 1.
	''' </summary>
	Private m_nIndex As Integer = 0
    Private m_objPrintOptions As clsPrintOptions

    <CLSCompliant(False)> Public Sub New(ByVal colSectionRevisionSummary As Collection, ByVal objPrintOptions As clsPrintOptions, ByVal objRevisionStyle As SpecData2.CharFormat)
		MyBase.New()

        ' The layout must be loaded first, since InitializeCustom styles and resizes the controls
        ' bound there.
        InitializeReport()
        InitializeCustom(colSectionRevisionSummary, objPrintOptions, objRevisionStyle)
	End Sub
    Public Sub InitializeReport()
        'Load the layout
        Me.LoadLayout(Me.GetType, "BrabeRel.arSectionRevisionSummary.rpx")

        Me.PageHeader = CType(Me.Sections("PageHeader"), PageHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), Detail)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), PageFooter)

        ' Header labels and detail boxes are taken by position, so the layout's control order must
        ' stay as these casts expect.
        Me.lblRevisionOrNumber = CType(Me.GroupHeader2.Controls(0), Label)
        Me.lblSectionOrClauses = CType(Me.GroupHeader2.Controls(1), Label)
        Me.lblNotesOrClause = CType(Me.GroupHeader2.Controls(2), Label)

        Me.txtRevisionCode = CType(Me.Detail.Controls(0), TextBox)
        Me.txtRevisionTitle = CType(Me.Detail.Controls(1), TextBox)
        Me.txtRevisionDate = CType(Me.Detail.Controls(2), TextBox)

    End Sub
    Private Sub InitializeCustom(ByVal colSectionRevisionSummary As Collection, ByVal objPrintOptions As clsPrintOptions, ByVal objRevisionStyle As SpecData2.CharFormat)
        m_colSectionRevisionSummary = colSectionRevisionSummary
        Me.m_objPrintOptions = objPrintOptions

        SetStyles(objRevisionStyle)
        ' Margins come before SetControlsSize, which computes the free width from them.
        SetMargins()
        SetControlsSize()
    End Sub
    'This sets the revision style of the report.
    Private Sub SetStyles(ByVal objRevisionStyle As SpecData2.CharFormat)
        Dim i As Integer, R As Integer, G As Integer, B As Integer
        Dim objFormat As SpecData2.CharFormat = Nothing
        Dim strStyleName As String = ""

        ' Only the style named RevisionInfo is matched, and it receives the format passed to the
        ' constructor.
        For i = 0 To Me.StyleSheet.Count - 1
            If Me.StyleSheet.Item(i).Name = "RevisionInfo" Then
                strStyleName = "RevisionInfo"
                objFormat = objRevisionStyle
            End If

            If strStyleName <> "" Then
                With Me.StyleSheet.Item(strStyleName)
                    .FontName = objFormat.Font
                    ' GetColorCodeToRGB fills R, G and B, from which an opaque colour is built.
                    GetColorCodeToRGB(objFormat.Color, R, G, B)
                    .ForeColor = System.Drawing.Color.FromArgb(R, G, B)
                    ' The only name ever assigned is RevisionInfo, so this branch does not run and
                    ' only font name and colour are applied; size and emphasis stay as in the
                    ' layout.
                    If strStyleName <> "RevisionInfo" Then
                        .FontSize = objFormat.FontSize / 20
                        .FontBold = objFormat.Bold
                        .FontItalic = objFormat.Italic
                        .FontStrikeThrough = objFormat.Strikeout
                        .FontUnderline = objFormat.Underline
                    End If
                End With
            End If
        Next
    End Sub
    Private Sub SetMargins()
        'Set the margins
        With PageSettings.Margins
            'Convert Twips to Inch   1 Inch = 1440 Twip
            .Top = m_objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Bottom = m_objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub
    'This routine implements fixes to ensure the controls size correspond
    'with the PageWidth chosen. It also enlarge the page width if there's space available.
    Private Sub SetControlsSize()
        With PageSettings
            ' Unlike the appendix report, no extra reserve is subtracted: 8.5 inch paper, 1 inch
            ' margins and a 6 inch print width leave 0.5.
            Dim nAvailWidth As Single = CSng(.PaperWidth - (.Margins.Right + .Margins.Left + Me.PrintWidth))

            If nAvailWidth > 0 Then
                ' The new width starts from the layout's current PrintWidth.
                Me.PrintWidth = Me.PrintWidth + nAvailWidth
                Me.lblSectionOrClauses.Width += nAvailWidth
                ' The extra width is split evenly over the three detail columns, each gaining 0.5
                ' / 3, about 0.167 inch in the example, and each following column is moved to
                ' start where the previous one now ends so they stay contiguous.
                Me.txtRevisionCode.Width += nAvailWidth / 3
                Me.txtRevisionTitle.Left = Me.txtRevisionCode.Left + Me.txtRevisionCode.Width
                Me.txtRevisionTitle.Width += nAvailWidth / 3
                Me.txtRevisionDate.Left = Me.txtRevisionTitle.Left + Me.txtRevisionTitle.Width
                Me.txtRevisionDate.Width += nAvailWidth / 3
                ' Header labels are realigned to the columns: the first matches the code column
                ' and the last spans the title and date columns together.
                Me.lblRevisionOrNumber.Width = Me.txtRevisionCode.Width
                Me.lblNotesOrClause.Left = Me.lblRevisionOrNumber.Left + Me.lblRevisionOrNumber.Width
                Me.lblNotesOrClause.Width = Me.txtRevisionTitle.Width + Me.txtRevisionDate.Width
            End If
        End With

    End Sub
	Private Sub arSectionRevisionSummary_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
		' FetchData writes to these names, so they are declared before the first record.
		Me.Fields.Add("RevisionCode")
		Me.Fields.Add("RevisionPurpose")
		Me.Fields.Add("RevisionDate")
	End Sub

    Private Sub arSectionRevisionSummary_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        Dim objItemDetails As clsItemDetails
        ' The report ends once MoveToNextItem reports that the index has passed the last item.
        eArgs.EOF = Not Me.MoveToNextItem()

        If Not eArgs.EOF Then
            objItemDetails = m_colSectionRevisionSummary.Item(m_nIndex)
            If Not objItemDetails Is Nothing Then
                With objItemDetails
                    Me.Fields("RevisionCode").Value = .RevisionCode
                    Me.Fields("RevisionPurpose").Value = .SectionRevisionPurpose
                    Me.Fields("RevisionDate").Value = .RevisionDate
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Increments before checking, so a collection with Count n yields n records and an empty or
    ''' Nothing collection yields none.
    ''' </summary>
    Private Function MoveToNextItem() As Boolean
        Me.m_nIndex += 1
        If Not m_colSectionRevisionSummary Is Nothing Then
            If Me.m_nIndex > m_colSectionRevisionSummary.Count Then
                Return False
            End If
        Else
            Return False
        End If

        Return True

    End Function
End Class
