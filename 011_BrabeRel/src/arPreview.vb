' Builds a print preview that shows how a specification's character styles and page layout will
' look, using an ActiveReports layout loaded from an embedded rpx. The constructor wires up the
' layout controls, copies each character format from the specification's style sheet onto the
' matching report style, shifts the body controls by the page indent, and fills the controls with
' the first group, worksection and clauses found. When the report finishes, ReportEnd draws on the
' generated pages: an optional highlight rectangle around the control for the chosen style, then
' any cash columns. The drawing reads fields set in the constructor, so those must be assigned
' before the report runs.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports SpecData2

Public Class arPreview
    Inherits DataDynamics.ActiveReports.ActiveReport
    ''' <summary>
    ''' Twips per inch; specification widths and indents are stored in twips and divided by this to
    ''' get the inches ActiveReports uses, e.g. 720 twips gives 0.5 inch.
    ''' </summary>
    Const TWIPS_TOINCHES As Integer = 1440

    ' specification object
    Private m_ObjSpec As Specification

    ' flag to highlight border
    Private m_blnHighlightStyle As Boolean

    ' highlighted style name
    Private m_enuCurrentReportStyle As String

    'flag to indicate use cash columns
    Private m_blnHasCashColumn As Boolean

    ' column width
    Private m_sngColWidth As Single

#Region "Begin ActiveReports Designer generated code"

    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader2 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader3 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter3 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private txtSpecTitle As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtSpecDate As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtTOCTitle As DataDynamics.ActiveReports.TextBox = Nothing
    Private Line1 As DataDynamics.ActiveReports.Line = Nothing
    Private txtTOCTitleBar As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtTOCGroup As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtTOCWorksection As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtGroupCode As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtGroupTitle As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtWSTitle As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtClauseNum As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtWSHeading As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtIndent As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtClauseInsert As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtClauseTitle As DataDynamics.ActiveReports.TextBox = Nothing
    Private txtClauseBody As DataDynamics.ActiveReports.TextBox = Nothing
    ''' <summary>
    ''' Controls are fetched by their position within each section, not by name, so adding, removing
    ''' or reordering controls in the rpx layout shifts these indexes and breaks the casts or binds
    ''' the wrong control.
    ''' </summary>
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "BrabeRel.arPreview.rpx")
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader3 = CType(Me.Sections("GroupHeader3"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter3 = CType(Me.Sections("GroupFooter3"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.txtSpecTitle = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtSpecDate = CType(Me.GroupHeader1.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOCTitle = CType(Me.GroupHeader2.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.Line1 = CType(Me.GroupHeader2.Controls(1), DataDynamics.ActiveReports.Line)
        Me.txtTOCTitleBar = CType(Me.GroupHeader2.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOCGroup = CType(Me.GroupHeader2.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOCWorksection = CType(Me.GroupHeader2.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtGroupCode = CType(Me.GroupHeader3.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtGroupTitle = CType(Me.GroupHeader3.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtWSTitle = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtClauseNum = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtWSHeading = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtIndent = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtClauseInsert = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtClauseTitle = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtClauseBody = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
    End Sub

#End Region

    ''' <summary>
    ''' Parameterless form only loads the layout; with no specification the highlight flag and cash
    ''' column flag stay False, so nothing is drawn at report end.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeReport()
    End Sub

    ''' <summary>
    ''' InitializeReport must run first because SetStyles, SetControlsNewSize and SetSampleData all
    ''' use the controls and style sheet it binds. The cash column fields are only read when
    ''' ReportEnd fires, so assigning them after the setup calls is sufficient.
    ''' </summary>
    <CLSCompliant(False)>
    Public Sub New(ByVal Specification As Specification, ByVal HighlightStyle As Boolean, Optional ByVal StyleName As modPublicMethods.ReportStyles = ReportStyles.SpecificationTitle)
        MyBase.New()
        Me.InitializeReport()

        ' initialize object
        m_ObjSpec = Specification
        m_blnHighlightStyle = HighlightStyle
        ' The enum is stored in a String field; DrawBorder and DrawCashColumns compare this string
        ' back against ReportStyles members.
        m_enuCurrentReportStyle = StyleName

        ' set report properties
        SetStyles()
        SetControlsNewSize()
        SetSampleData()

        'does this report have cash columns
        If m_ObjSpec.StyleSheet.CashColumnCount > 0 Then
            m_blnHasCashColumn = True
            ' Column width converted from twips to inches; with 1080 twips this gives 0.75 inch
            ' per column.
            m_sngColWidth = m_ObjSpec.StyleSheet.CashColumnWidth / TWIPS_TOINCHES
        End If
    End Sub

    ''' <summary>
    ''' Walks every style defined in the rpx and, for each name it recognises, copies font, size,
    ''' emphasis and colour from the specification's CharFormat of the same purpose.
    ''' </summary>
    Private Sub SetStyles()
        Dim intGreen As Integer
        Dim intBlue As Integer
        Dim intRed As Integer
        Dim objCharFormat As CharFormat
        Dim i As Integer
        Dim strStyleName As String

        strStyleName = ""
        objCharFormat = Nothing
        For i = 0 To Me.StyleSheet.Count - 1
            If Me.StyleSheet(i).Name = "SpecTitle" Then
                'SPECIFICATION TITLE
                strStyleName = "SpecTitle"
                objCharFormat = m_ObjSpec.StyleSheet.SpecificationTitle
            ElseIf Me.StyleSheet(i).Name = "SpecDate" Then
                'SPECIFICATION DATE
                strStyleName = "SpecDate"
                objCharFormat = m_ObjSpec.StyleSheet.ProjectDate
            ElseIf Me.StyleSheet(i).Name = "TOCTitle" Then
                'TABLE OF CONTENTS TITLE
                strStyleName = "TOCTitle"
                objCharFormat = m_ObjSpec.StyleSheet.TOCtitleStyle
            ElseIf Me.StyleSheet(i).Name = "TOCTitleBar" Then
                'TABLE OF CONTENTS TITLE BAR
                strStyleName = "TOCTitleBar"
                objCharFormat = m_ObjSpec.StyleSheet.TOCtitleBarStyle
            ElseIf Me.StyleSheet(i).Name = "TOCGroup" Then
                'TABLE OF CONTENTS GROUP
                strStyleName = "TOCGroup"
                objCharFormat = m_ObjSpec.StyleSheet.TOCgroupStyle
            ElseIf Me.StyleSheet(i).Name = "TOCWorksection" Then
                'TABLE OF CONTENTS WORKSECTION
                strStyleName = "TOCWorksection"
                objCharFormat = m_ObjSpec.StyleSheet.TOCworksectionStyle
            ElseIf Me.StyleSheet(i).Name = "GroupCode" Then
                'GROUP CODE
                strStyleName = "GroupCode"
                objCharFormat = m_ObjSpec.StyleSheet.GroupCode
            ElseIf Me.StyleSheet(i).Name = "GroupTitle" Then
                'GROUP TITLE
                strStyleName = "GroupTitle"
                objCharFormat = m_ObjSpec.StyleSheet.GroupTitle
            ElseIf Me.StyleSheet(i).Name = "WorksectionTitle" Then
                'WORKSECTION TITLE
                strStyleName = "WorksectionTitle"
                objCharFormat = m_ObjSpec.StyleSheet.WorksectionTitle
            ElseIf Me.StyleSheet(i).Name = "WorksectionHeading" Then
                'WORKSECTION HEADING
                strStyleName = "WorksectionHeading"
                objCharFormat = m_ObjSpec.StyleSheet.WorksectionHeading
            ElseIf Me.StyleSheet(i).Name = "ClauseNumber" Then
                'CLAUSE NUMBER
                strStyleName = "ClauseNumber"
                objCharFormat = m_ObjSpec.StyleSheet.ClauseNumber
            ElseIf Me.StyleSheet(i).Name = "ClauseTitle" Then
                'CLAUSE HEADING
                strStyleName = "ClauseTitle"
                objCharFormat = m_ObjSpec.StyleSheet.ClauseTitle
            ElseIf Me.StyleSheet(i).Name = "ClauseBody" Then
                'TEXT PARAGRAPH
                strStyleName = "ClauseBody"
                objCharFormat = m_ObjSpec.StyleSheet.ClauseBody
            ElseIf Me.StyleSheet(i).Name = "ClauseInsert" Then
                'INSERT PARAGRAPH
                strStyleName = "ClauseInsert"
                objCharFormat = m_ObjSpec.StyleSheet.ClauseInsert
            End If
            ' Applies the format only once a recognised style name has been seen and the
            ' specification returned a format for it.
            If strStyleName <> "" And objCharFormat IsNot Nothing Then
                With Me.StyleSheet(strStyleName)
                    'get and set each attribute
                    'font name
                    .FontName = objCharFormat.Font
                    'font size is adjusted
                    If strStyleName = "CashColTitle" Then
                        .FontSize = CSng((objCharFormat.FontSize / 20) * 2)
                    Else
                        ' Preview sizes are enlarged: the stored size is divided by 20 and then
                        ' tripled, so a FontSize of 240 becomes 36; the doubled branch above uses
                        ' the same division with a factor of 2.
                        .FontSize = CSng((objCharFormat.FontSize / 20) * 3)
                    End If
                    'styles
                    .FontBold = objCharFormat.Bold
                    .FontItalic = objCharFormat.Italic
                    .FontStrikeThrough = objCharFormat.Strikeout
                    .FontUnderline = objCharFormat.Underline
                    ' The specification keeps colour as a single code; the helper splits it into
                    ' red, green and blue components through the three output variables so they
                    ' can be combined into a System.Drawing colour.
                    GetColorCodeToRGB(objCharFormat.Color, intRed, intGreen, intBlue)
                    .ForeColor = System.Drawing.Color.FromArgb(intRed, intGreen, intBlue)
                End With
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Moves the body controls right by the specification's indent while txtIndent grows by the
    ''' same amount, so the indent marker fills the gap the others leave.
    ''' </summary>
    Private Sub SetControlsNewSize()
        Dim sngIndent As Single
        Dim objPageLayout As PageLayout

        'adjusts the size of the  controls (in inches) in the rpx file
        'report default is top margin(1") and paginate below heading
        ' to the left (0")
        objPageLayout = m_ObjSpec.PageLayout

        'check if there is an indent in the pagelayout
        If objPageLayout.Indent > 0 Then
            ' Indent converted to inches, e.g. 1440 twips moves each control one inch right.
            sngIndent = m_ObjSpec.PageLayout.Indent / TWIPS_TOINCHES
            With txtIndent
                .Width += sngIndent
            End With
            With txtWSHeading
                .Left += sngIndent
                ' Width shrinks by the same amount the left edge moved, keeping the right edge
                ' where the layout placed it.
                .Width -= sngIndent
            End With
            With txtClauseTitle
                .Left += sngIndent
                ' This control is narrowed like the others, so its right edge stays put.
                .Width -= sngIndent
            End With
            With txtClauseBody
                .Left += sngIndent
                .Width -= sngIndent
            End With
            With txtClauseInsert
                .Left += sngIndent
                .Width -= sngIndent
            End With
        End If

        objPageLayout = Nothing
    End Sub

    ''' <summary>
    ''' Fills the preview controls with real content: the specification title, today's date, and the
    ''' first group and its first worksection.
    ''' </summary>
    Private Sub SetSampleData()
        Dim objClause As Clause
        Dim objGroup As Group
        Dim objWS As Worksection
        Dim blnHasClause As Boolean
        Dim blnHasWorksection As Boolean

        ' abort if no groups in spec
        If m_ObjSpec.Groups.Count > 0 Then
            ' populate a couple of the group and worksection controls
            txtSpecTitle.Text = m_ObjSpec.Title
            ' Current date as day, abbreviated month name and four-digit year.
            txtSpecDate.Text = Format(Now, "d MMM yyyy")

            ' Groups and Worksections are indexed from 1 here; the Count checks above guard
            ' against an empty collection.
            objGroup = m_ObjSpec.Groups.Item(1)
            If objGroup.Worksections.Count > 0 Then
                objWS = objGroup.Worksections.Item(1)
                txtTOCGroup.Text = objGroup.Key & " " & objGroup.Title
                txtTOCWorksection.Text = objWS.Key & " " & objWS.Title
                txtGroupCode.Text = objGroup.Key
                txtGroupTitle.Text = objGroup.Title
                txtWSTitle.Text = objWS.Key & " " & objWS.Title

                ' Scans clauses in order for a HeadingOrder 2 clause (used as the worksection
                ' heading) and a HeadingOrder 0 clause (used for clause number and title). Later
                ' matches overwrite earlier ones until both kinds have been found, then the loop
                ' stops. If neither appears, those controls keep their layout text.
                For Each objClause In objWS.Clauses
                    If objClause.HeadingOrder = 2 Then
                        txtWSHeading.Text = objClause.Title
                        blnHasWorksection = True
                    End If
                    If objClause.HeadingOrder = 0 Then
                        txtClauseNum.Text = objClause.ClauseNumber
                        txtClauseTitle.Text = objClause.Title
                        blnHasClause = True
                    End If
                    If blnHasWorksection = True And blnHasClause = True Then Exit For
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after the pages exist, so both drawing steps paint directly onto rendered pages; the
    ''' border is drawn before the cash columns.
    ''' </summary>
    Private Sub ActiveReportPreview_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReportEnd
        DrawBorder()
        DrawCashColumns()
    End Sub

    ''' <summary>
    ''' When highlighting is on, picks the control that displays the selected style and the page
    ''' index it lands on, then draws a thick steel-blue rectangle around it. Page indexes used: 0
    ''' for specification title and date, 1 for the contents entries, 2 for group code and title, 3
    ''' for worksection, clause and indent controls.
    ''' </summary>
    Private Sub DrawBorder()
        Dim intPage As Integer = 0
        Dim i As Integer
        Dim objCtrl As DataDynamics.ActiveReports.TextBox = Nothing
        Dim sngLeft As Single
        Dim sngTop As Single
        Dim sngWidth As Single
        Dim sngHeight As Single

        If m_blnHighlightStyle = True Then
            If Not m_enuCurrentReportStyle Is Nothing Then
                ' Each pass tests the same stored style, so a match exits on the first pass; the
                ' loop body does not depend on i.
                For i = 0 To Me.StyleSheet.Count - 1
                    If m_enuCurrentReportStyle = ReportStyles.SpecificationTitle Then
                        objCtrl = Me.txtSpecTitle
                        intPage = 0
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.SpecificationDate Then
                        objCtrl = Me.txtSpecDate
                        intPage = 0
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.TOCTitle Then
                        objCtrl = Me.txtTOCTitle
                        intPage = 1
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.TOCTitleBar Then
                        objCtrl = Me.txtTOCTitleBar
                        intPage = 1
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.TOCGroup Then
                        objCtrl = Me.txtTOCGroup
                        intPage = 1
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.TOCWorksection Then
                        objCtrl = Me.txtTOCWorksection
                        intPage = 1
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.GroupCode Then
                        objCtrl = Me.txtGroupCode
                        intPage = 2
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.GroupTitle Then
                        objCtrl = Me.txtGroupTitle
                        intPage = 2
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.WorksectionTitle Then
                        objCtrl = Me.txtWSTitle
                        intPage = 3
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.WorksectionHeading Then
                        objCtrl = Me.txtWSHeading
                        intPage = 3
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.ClauseNumber Then
                        objCtrl = Me.txtClauseNum
                        intPage = 3
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.ClauseTitle Then
                        objCtrl = Me.txtClauseTitle
                        intPage = 3
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.ClauseBody Then
                        objCtrl = Me.txtClauseBody
                        intPage = 3
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.ClauseInsert Then
                        objCtrl = Me.txtClauseInsert
                        intPage = 3
                        Exit For
                    End If

                    ' Cash columns have no single control; their highlight is applied by
                    ' DrawCashColumns through its pen colour and width, so no control is chosen
                    ' here.
                    If m_enuCurrentReportStyle = ReportStyles.CashColumns Then
                        intPage = 3
                        Exit For
                    End If

                    If m_enuCurrentReportStyle = ReportStyles.Indent Then
                        objCtrl = Me.txtIndent
                        intPage = 3
                        Exit For
                    End If
                Next i

                ' Skipped for cash columns because objCtrl was not set for that style.
                If m_enuCurrentReportStyle <> ReportStyles.CashColumns Then
                    With objCtrl
                        'add the left margin and top margin of report so border ractangle surrounds
                        ' whole control and not just the control
                        sngLeft = .Left + Me.PageSettings.Margins.Left
                        sngTop = .Top + Me.PageSettings.Margins.Top
                        sngWidth = .Width
                        sngHeight = .Height
                    End With

                    ' The pen settings are set on the page before DrawRect so the rectangle uses a
                    ' width of 8 and a transparent fill.
                    With Me.Document.Pages(intPage)
                        .ForeColor = Color.SteelBlue
                        .BackColor = Color.Transparent
                        .PenWidth = 8
                        .DrawRect(sngLeft, sngTop, sngWidth, sngHeight)
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws one bordered column per cash column, working leftwards from the right edge of the
    ''' printable area, each with its title at the top and a shared line near the bottom.
    ''' </summary>
    Private Sub DrawCashColumns()
        Dim intCol As Integer
        Dim intGreen As Integer
        Dim intBlue As Integer
        Dim intRed As Integer
        Dim intStyle As FontStyle
        Dim strFontName As String
        Dim objPage As DataDynamics.ActiveReports.Document.Page
        Dim objCharFormat As CharFormat
        Dim strTitle(3) As String
        Dim sngColLeft As Single
        Dim sngTopLine As Single
        Dim sngColTop As Single
        Dim sngColBottom As Single
        Dim sngColRight As Single
        Dim sngColWidth As Single
        Dim sngTitleLeft As Single
        Dim intLength As Integer
        Dim sngWidth As Single
        Dim sngFontSize As Single

        'alter the size of the columns so they fit on the page
        If m_blnHasCashColumn Then
            ' PrintWidth plus the left margin is the right edge of the printable area; subtracting
            ' one column width gives the left edge of the rightmost column. With PrintWidth 6.5,
            ' left margin 1 and columns 0.75 wide, this is 6.75.
            sngColRight = Me.PrintWidth - m_sngColWidth + Me.PageSettings.Margins.Left
            sngColTop = Me.PageSettings.Margins.Top + 0.2
            ' Column height is the paper height less both margins and the 0.2 inch top offset;
            ' with paper 11, margins 1 and 1, columns start at 1.2 and are 8.8 high, and the
            ' bottom line sits 0.5 above their end at 9.5.
            sngWidth = Me.PageSettings.PaperHeight - _
                (Me.PageSettings.Margins.Bottom + Me.PageSettings.Margins.Top + 0.2)
            sngColBottom = sngColTop + sngWidth - 0.5
            sngTopLine = sngColRight + m_sngColWidth
            ' Everything below is drawn on the page ActiveReports reports as current when
            ' ReportEnd fires.
            objPage = Me.CurrentPage
            ' When cash columns are the highlighted style they use the same steel blue and pen
            ' width 8 as DrawBorder; otherwise the specification's cash column colour with a
            ' thinner pen.
            If m_enuCurrentReportStyle = ReportStyles.CashColumns Then
                objPage.ForeColor = Color.SteelBlue
                objPage.PenWidth = 8
            Else
                GetColorCodeToRGB(m_ObjSpec.StyleSheet.CashColumnStyle.Color, intRed, intGreen, intBlue)
                objPage.ForeColor = System.Drawing.Color.FromArgb(intRed, intGreen, intBlue)
                objPage.PenWidth = 3
            End If
            For intCol = 0 To m_ObjSpec.StyleSheet.CashColumnCount - 1
                ' sngColWidth starts at zero and grows by one column width per pass, so column 0
                ' sits at the rightmost slot, column 1 one width to its left, and so on.
                sngColLeft = sngColRight - sngColWidth
                objPage.DrawRect(sngColLeft, sngColTop, m_sngColWidth, sngWidth)
                strTitle(0) = m_ObjSpec.StyleSheet.CashColumnTitle1
                strTitle(1) = m_ObjSpec.StyleSheet.CashColumnTitle2
                strTitle(2) = m_ObjSpec.StyleSheet.CashColumnTitle3
                strTitle(3) = m_ObjSpec.StyleSheet.CashColumnTitle4
                objCharFormat = m_ObjSpec.StyleSheet.CashColumnStyle
                strFontName = objCharFormat.Font
                intStyle = FontStyle.Regular
                ' Titles use half the enlargement of SetStyles: size divided by 20 then doubled,
                ' so 240 gives 24.
                sngFontSize = (objCharFormat.FontSize / 20) * 2
                ' FontStyle values are separate bits, so adding each flag once builds the same
                ' combination as a bitwise Or.
                If objCharFormat.Bold = True Then intStyle = intStyle + FontStyle.Bold
                If objCharFormat.Italic = True Then intStyle = intStyle + FontStyle.Italic
                If objCharFormat.Underline = True Then intStyle = intStyle + FontStyle.Underline
                If objCharFormat.Strikeout = True Then intStyle = intStyle + FontStyle.Strikeout
                objPage.Font = New System.Drawing.Font(strFontName, sngFontSize, intStyle)
                ' Titles are indexed from the end so they read left to right: with three columns
                ' the rightmost (intCol 0) gets the third title and the leftmost the first. The
                ' index stays within the four-element array only while CashColumnCount is at most
                ' 4.
                intLength = strTitle(m_ObjSpec.StyleSheet.CashColumnCount - 1 - intCol).Length()
                ' Titles longer than six characters start 0.05 inch inside the column instead of
                ' 0.1 to leave more room for the text.
                If intLength > 6 Then
                    sngTitleLeft = sngColLeft + 0.05
                Else
                    sngTitleLeft = sngColLeft + 0.1
                End If
                objPage.DrawText(strTitle(m_ObjSpec.StyleSheet.CashColumnCount - 1 - intCol), sngTitleLeft, sngColTop, m_sngColWidth, 3)
                ' Horizontal rule runs from this column's left edge to the right edge of the
                ' printable area, so each pass redraws and extends the same bottom line.
                objPage.DrawLine(sngColLeft, sngColBottom, sngColRight + m_sngColWidth, sngColBottom)
                sngColWidth += m_sngColWidth
            Next intCol
            objPage = Nothing
        End If
    End Sub

End Class
