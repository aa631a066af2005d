''' <summary>
''' Builds a comparison report that lists construction rows from an XML document against one column
''' per spreadsheet, showing each row's price and percentage in every column and per-column totals
''' in the footer. The constructor applies paper settings, reads root attributes, turns each
''' Construction element into a compConstruction with its Item children, sorts them and binds the
''' list as the data source. ReportStart creates the per-spreadsheet header, detail and footer boxes
''' at 1.5-inch steps and records column boundaries in m_points. Detail_Format fills the detail
''' boxes by control name for the next row, walking the sorted list with its own counter, so those
''' boxes must exist before any row is formatted. ReportEnd draws grey vertical separators on every
''' page at the recorded boundaries.
''' </summary>
Public Class arCompare
    Inherits DataDynamics.ActiveReports.ActiveReport


#Region " ActiveReports Designer generated code "
    ''' <summary>
    ''' Cursor into m_lstCons, advanced once per Detail_Format; it assumes detail rows are formatted
    ''' one per record in the same order as the bound list.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_printSettings As clsPrintSettings
    ''' <summary>
    ''' X offsets in inches, relative to the left margin, where ReportEnd draws vertical separators;
    ''' seeded with 3 for the first column's left edge and extended by ReportStart.
    ''' </summary>
    Private m_points As List(Of Double)
    Private m_objRawXML As Xml.XmlDocument
    Private m_lstCons As List(Of compConstruction)
    Private m_intNumOfSpreadSheets As Integer
    Private m_strCurrencySymbol As String
    ''' <summary>
    ''' When true, rows coded PS and 00 are dropped and row numbers show the visKey attribute
    ''' instead of the code.
    ''' </summary>
    Private m_boolIsSpec As Boolean
    Public Sub New(ByVal objXMLData As Xml.XmlDocument, ByVal objPSettings As clsPrintSettings, Optional ByVal bSuppressPrinter As Boolean = False)
        MyBase.New()

        'This call is required by the ActiveReports Designer.
        'Do not modify it using the code editor.
        InitializeReport()
        m_printSettings = objPSettings
        m_objRawXML = objXMLData
        m_points = New List(Of Double)

        m_points.Add(3) 'This line is needed for the first column, allows ...

        '...There to be a space before the first column separator!
        m_intNumOfSpreadSheets = 0

        ' The root currencySymbol attribute is prefixed to every price and total shown.
        m_strCurrencySymbol = m_objRawXML.DocumentElement.GetAttribute("currencySymbol")

        PageSettings.Margins.Right = 0.25

        ' With bSuppressPrinter true, neither the paper size nor the printer paper kind is set;
        ' only the page orientation below is still applied.
        If Not bSuppressPrinter Then
            PageSettings.DefaultPaperSize = False
            PageSettings.PaperHeight = m_printSettings.PaperHeight
            PageSettings.PaperWidth = m_printSettings.PaperWidth

            Try
                ' Any paper name other than "A4" maps to A3; if setting the printer's paper kind
                ' throws, the report falls back to the default paper size instead of failing.
                If m_printSettings.PapeName = "A4" Then
                    Document.Printer.PaperKind = Drawing.Printing.PaperKind.A4
                Else
                    Document.Printer.PaperKind = Drawing.Printing.PaperKind.A3
                End If

            Catch ex As Exception
                PageSettings.DefaultPaperSize = True

            End Try


        End If

        ' Orientation is applied regardless of bSuppressPrinter, but the printer itself is only
        ' switched to landscape when not suppressed.
        If Not m_printSettings.PaperIsPortrait Then

            PageSettings.Orientation = DataDynamics.ActiveReports.Document.PageOrientation.Landscape

            If Not bSuppressPrinter Then
                Document.Printer.Landscape = True

            End If


        End If

        rtbTitle.RTF = m_printSettings.rtfReportString(objXMLData.DocumentElement.GetAttribute("title"), 12, FontStyle.Bold, clsPrintSettings.FontAlign.Left, Color.Black)
        rtbItemTitle.RTF = m_printSettings.rtfReportString("Priceable items", FontStyle.Bold, clsPrintSettings.FontAlign.Left)

        rtbTenderSumTitle.RTF = m_printSettings.rtfReportString("Tender sum", FontStyle.Bold, clsPrintSettings.FontAlign.Left)


        'resort nodes to QUAVOVEX specifed order
        m_lstCons = New List(Of compConstruction)
        Dim objComp As compConstruction

        ' The attribute string is converted implicitly to Boolean, so it must be "True", "False"
        ' or numeric; a missing attribute gives an empty string and the conversion throws.
        m_boolIsSpec = objXMLData.DocumentElement.GetAttribute("isSpecifierSpreadSheet")

        For Each elem As Xml.XmlElement In objXMLData.SelectNodes("//Construction")

            ' Rows coded PS or 00 are kept only for non-specifier spreadsheets; every other
            ' Construction element is added.
            If (elem.GetAttribute("code") = "PS") Or (elem.GetAttribute("code") = "00") Then
                If Not m_boolIsSpec Then
                    objComp = New compConstruction(elem, m_boolIsSpec)
                    m_lstCons.Add(objComp)

                End If

            Else
                objComp = New compConstruction(elem, m_boolIsSpec)
                m_lstCons.Add(objComp)

            End If

        Next

        ' Uses compConstruction.CompareTo, so codes 3, PS, 00, 1 become 00, PS, 1, 3; this one
        ' order drives both the data source and m_intCurrent in Detail_Format.
        m_lstCons.Sort()

        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstCons)

    End Sub

    'Required by the ActiveReports Designer
    'Do not modify it using the code editor.
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter
    Private rtbTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbItemTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbConsTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbNum As DataDynamics.ActiveReports.RichTextBox
    Private lnDetail As DataDynamics.ActiveReports.Line
    Private rtbTenderSumTitle As DataDynamics.ActiveReports.RichTextBox
    Private lnFoot As DataDynamics.ActiveReports.Line
    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Public Sub InitializeReport()
        ' The controls below are fetched by index, so their order in the layout resource must
        ' match these indices.
        LoadLayout(Me.GetType, "TalnoVel.arCompare.rpx")
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        Me.rtbTitle = CType(Me.ReportHeader.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbItemTitle = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbConsTitle = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtbNum = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.lnDetail = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Line)
        Me.rtbTenderSumTitle = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.lnFoot = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.Format
        Dim objComp As compConstruction
        Dim strPercent As String

        ' Stops the cursor running past the list if more detail rows are formatted than there are
        ' constructions.
        If m_intCurrent < m_lstCons.Count Then
            objComp = m_lstCons(m_intCurrent)
            m_intCurrent += 1

            rtbNum.Clear()

            ' PS and 00 rows get no number; rtbNum was cleared above so the previous row's number
            ' does not carry over.
            If (objComp.Key <> "PS") And (objComp.Key <> "00") Then
                If m_boolIsSpec Then
                    rtbNum.RTF = m_printSettings.rtfReportString(objComp.VisKey)
                Else
                    rtbNum.RTF = m_printSettings.rtfReportString(objComp.Key)

                End If

            End If

            rtbConsTitle.RTF = m_printSettings.rtfReportString(objComp.Title, FontStyle.Regular, clsPrintSettings.FontAlign.Left)

            strPercent = ""

            ' Each item writes into controls named by its key, created in ReportStart from the
            ' Spreadsheet keys; an item key with no matching Spreadsheet makes CType yield Nothing
            ' and the RTF assignment throws.
            For Each objitem As ConsItems In objComp.SubItems
                ' The PS row shows the root "ps" attribute in every column instead of the item's
                ' price, with "n/a" as percentage except in column 0.
                If objComp.Key = "PS" Then

                    CType(Detail.Controls("consVal_" & objitem.Key), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_strCurrencySymbol & m_objRawXML.DocumentElement.GetAttribute("ps"))
                    If objitem.Key <> 0 Then
                        CType(Detail.Controls("consPercent_" & objitem.Key), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString("n/a", Color.Black)

                    End If

                Else
                    CType(Detail.Controls("consVal_" & objitem.Key), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(m_strCurrencySymbol & objitem.Price)
                    ' A percent other than "n/a" or empty is wrapped, e.g. "5.2" becomes "(5.2%)";
                    ' "n/a" and empty text are shown unchanged.
                    strPercent = objitem.Percent

                    If Not ((strPercent = "n/a") Or (strPercent = "")) Then
                        strPercent = "(" & strPercent & "%)"

                    End If

                    Dim iPercentColour As Integer
                    Dim oMColour As Color = Color.Black

                    ' Colour is already an Integer, so this parse always succeeds: positive gives
                    ' green, negative red, zero black.
                    If Integer.TryParse(objitem.Colour, iPercentColour) Then

                        If iPercentColour > 0 Then
                            oMColour = Color.Green

                        ElseIf iPercentColour < 0 Then
                            oMColour = Color.Red

                        End If

                    End If

                    CType(Detail.Controls("consPercent_" & objitem.Key), DataDynamics.ActiveReports.RichTextBox).RTF = m_printSettings.rtfReportString(strPercent, oMColour)

                End If

            Next

            ' The line spans the print width less 0.038 inch, the same width ReportStart gives
            ' lnFoot.
            lnDetail.Width = CSng(Me.PrintWidth - 0.063 + 0.025)

        End If

    End Sub

    Private Sub arCompare_ReportEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ReportEnd
        ' The extra 0.025 matches the offset used for the detail and footer line widths.
        Dim start As Double = PageSettings.Margins.Left + 0.025
        Dim y As Double


        For Each page As DataDynamics.ActiveReports.Document.Page In Document.Pages

            page.ForeColor = Color.Gray

            ' On the first page separators start below the report header, on later pages at the
            ' top margin; all end at the page's bottom margin.
            If Document.Pages.IndexOf(page) = 0 Then
                y = PageSettings.Margins.Top + ReportHeader.Height

            Else
                y = PageSettings.Margins.Top

            End If

            ' Each m_points offset becomes one line, e.g. with a left margin of 1 and offset 4.5
            ' the line is drawn at x = 5.525.
            For Each item As Double In m_points
                page.DrawLine(CSng(item + start), CSng(y), CSng(item + start), page.Height - page.Margins.Bottom)
            Next

        Next

    End Sub

    ''' <summary>
    ''' One report row: a Construction element's code, title, optional visKey and its Item children
    ''' parsed into ConsItems.
    ''' </summary>
    Private Class compConstruction
        Implements IComparable

        Private m_strKey As String
        Private m_strTitle As String
        Private m_lstItems As List(Of ConsItems)
        Private m_strSpecVisKey As String

        Friend ReadOnly Property Key() As String
            Get
                Return m_strKey

            End Get

        End Property

        Friend ReadOnly Property VisKey() As String
            Get
                Return m_strSpecVisKey

            End Get

        End Property

        Friend ReadOnly Property Title() As String
            Get
                Return m_strTitle

            End Get

        End Property

        Friend ReadOnly Property SubItems() As List(Of ConsItems)
            Get
                Return m_lstItems

            End Get

        End Property

        Friend Sub New(ByVal xmlElem As Xml.XmlElement, ByVal bIsSpecification As Boolean)
            Dim objConsItem As ConsItems

            ' An element with any other name leaves every field Nothing, including SubItems, which
            ' Detail_Format then could not enumerate.
            If xmlElem.Name = "Construction" Then
                m_strTitle = xmlElem.GetAttribute("title")

                If bIsSpecification Then
                    m_strSpecVisKey = xmlElem.GetAttribute("visKey")

                Else
                    m_strSpecVisKey = ""

                End If

                m_strKey = xmlElem.GetAttribute("code")
                m_lstItems = New List(Of ConsItems)

                ' The loop variable is typed XmlElement, so every child node must be an element; a
                ' text or comment child fails the cast.
                For Each elemSub As Xml.XmlElement In xmlElem.ChildNodes
                    objConsItem = New ConsItems(elemSub)
                    m_lstItems.Add(objConsItem)
                Next

            End If

        End Sub

        ''' <summary>
        ''' Orders 00 first, then PS, then the rest by integer value of the code; against other
        ''' numeric codes 00 compares as 0. Any other non-numeric code makes CInt throw, which
        ''' aborts the sort.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            If TypeOf obj Is compConstruction Then

                Dim objOther As compConstruction
                objOther = CType(obj, compConstruction)

                If m_strKey = "PS" Then
                    If objOther.Key = "PS" Then
                        Return 0

                    ElseIf objOther.Key = "00" Then
                        Return 1

                    Else
                        Return -1
                    End If

                Else

                    If objOther.Key = "PS" Then
                        If m_strKey = "00" Then
                            Return -1
                        Else
                            Return 1
                        End If

                    Else
                        'Key must be convertible to integers 
                        'CInt(for construction) otherwise error will be thrown
                        Return CInt(m_strKey).CompareTo(CInt(objOther.Key))

                    End If
                End If

            Else
                Throw New ArgumentException("object is not a Construction construct")
            End If
        End Function

    End Class

    ''' <summary>
    ''' One Item child: its spreadsheet key, price text, percentage text and a colour sign.
    ''' </summary>
    Private Class ConsItems

        Private m_strPrice As String
        Private m_intColour As Integer
        Private m_intKey As Integer
        Private m_strPercent As String

        Friend ReadOnly Property Price() As String
            Get
                Return m_strPrice

            End Get

        End Property
        Friend ReadOnly Property Colour() As Integer
            Get
                Return m_intColour

            End Get

        End Property

        Friend ReadOnly Property Key() As Integer
            Get
                Return m_intKey

            End Get

        End Property


        Friend ReadOnly Property Percent() As String
            Get
                Return m_strPercent

            End Get

        End Property

        Friend Sub New(ByVal xmlElem As Xml.XmlElement)
            If xmlElem.Name = "Item" Then
                m_strPrice = xmlElem.GetAttribute("price")
                ' The key must be an integer string or Integer.Parse throws; it selects the
                ' consVal_ and consPercent_ controls by name.
                m_intKey = Integer.Parse(xmlElem.GetAttribute("key"))
                Dim sColour As String = ""
                sColour = xmlElem.GetAttribute("color")

                ' A missing colour leaves the default 0 and an unparsable one is reset to 0, so
                ' Colour is 0 unless the attribute holds an integer.
                If sColour <> "" AndAlso Not Integer.TryParse(sColour, m_intColour) Then
                    m_intColour = 0
                End If

                m_strPercent = xmlElem.GetAttribute("per")

            End If

        End Sub

    End Class

    Private Sub arCompare_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportStart
        ' Columns start 3 inches in, leaving room for the number and title boxes, matching the
        ' first entry of m_points.
        Dim dblStart As Double = 3

        Dim rtbCurrentST As DataDynamics.ActiveReports.RichTextBox
        Dim strNum As String
        strNum = ""

        ' Spreadsheets are laid out in document order, one 1.5-inch column each: title in the
        ' group header, value and percent boxes in the detail band, totals in the footer.
        For Each xmlElement As Xml.XmlElement In m_objRawXML.SelectNodes("//Spreadsheet")
            strNum = xmlElement.GetAttribute("key")

            rtbCurrentST = New DataDynamics.ActiveReports.RichTextBox
            rtbCurrentST.Name = "sST" & strNum
            rtbCurrentST.Width = 1.5
            rtbCurrentST.RTF = m_printSettings.rtfReportString(xmlElement.GetAttribute("title"), FontStyle.Bold, clsPrintSettings.FontAlign.Centre)
            rtbCurrentST.Location = New PointF(CSng(dblStart), 0.063F)
            rtbCurrentST.Height = 0.2
            Me.GroupHeader1.Controls.Add(rtbCurrentST)

            'Add Construction value RTF
            rtbCurrentST = New DataDynamics.ActiveReports.RichTextBox
            rtbCurrentST.Location = New PointF(CSng(dblStart), 0.063F)
            rtbCurrentST.Width = 0.8
            ' Column 0 titled "Pre-tender estimate" shows no percentage: its value box widens to
            ' 1.45 and its percent box shrinks to zero width.
            If strNum = "0" AndAlso xmlElement.GetAttribute("title") = "Pre-tender estimate" Then
                rtbCurrentST.Width = 1.45
            End If
            rtbCurrentST.Height = 0.2
            rtbCurrentST.Name = "consVal_" & strNum
            Detail.Controls.Add(rtbCurrentST)

            'Add Construction percent RTF
            rtbCurrentST = New DataDynamics.ActiveReports.RichTextBox
            rtbCurrentST.Height = 0.2
            rtbCurrentST.Width = 0.65
            If strNum = "0" AndAlso xmlElement.GetAttribute("title") = "Pre-tender estimate" Then
                rtbCurrentST.Width = 0.0
            End If
            ' The percent box sits 0.8 inch into the column, directly after the value box.
            rtbCurrentST.Location = New PointF(CSng(dblStart + 0.8), 0.063F)
            rtbCurrentST.Text = ""
            rtbCurrentST.Name = "consPercent_" & strNum
            Detail.Controls.Add(rtbCurrentST)

            'Add ContractTotal RTF
            rtbCurrentST = New DataDynamics.ActiveReports.RichTextBox
            rtbCurrentST.Name = "sSTtotal_" & strNum
            rtbCurrentST.RTF = m_printSettings.rtfReportString(m_strCurrencySymbol & xmlElement.GetAttribute("contractSum"), FontStyle.Bold, clsPrintSettings.FontAlign.Right)
            rtbCurrentST.Location = New PointF(CSng(dblStart), 0.063F)
            rtbCurrentST.Height = 0.2


            ' Column 0's footer shows only its total across 1.45 inch; other columns show the
            ' total in 0.8 inch plus a bracketed percentage.
            If strNum = "0" Then
                rtbCurrentST.Width = 1.45
                Me.ReportFooter.Controls.Add(rtbCurrentST)
            Else
                rtbCurrentST.Width = 0.8
                rtbCurrentST.RTF = m_printSettings.rtfReportString(m_strCurrencySymbol & xmlElement.GetAttribute("contractSum"), FontStyle.Bold, clsPrintSettings.FontAlign.Right)
                Me.ReportFooter.Controls.Add(rtbCurrentST)

                'Add Percent (ContractTotal) RTF
                rtbCurrentST = New DataDynamics.ActiveReports.RichTextBox()
                rtbCurrentST.Name = "sSTtotal_Percent" & strNum
                Dim iPercentColour As Integer
                Dim oMColour As Color = Color.Black

                ' In the footer a negative percentage is green and a positive one red; a
                ' non-integer such as "2.5" stays black.
                If Integer.TryParse(xmlElement.GetAttribute("per"), iPercentColour) Then
                    If iPercentColour < 0 Then
                        oMColour = Color.Green

                    ElseIf iPercentColour > 0 Then
                        oMColour = Color.Red
                    End If
                End If

                rtbCurrentST.RTF = m_printSettings.rtfReportString("(" & xmlElement.GetAttribute("per") & "%)", FontStyle.Bold, clsPrintSettings.FontAlign.Right, oMColour)
                rtbCurrentST.Location = New PointF(CSng(dblStart + 0.8), 0.063F)
                rtbCurrentST.Height = 0.2
                rtbCurrentST.Width = 0.65
                Me.ReportFooter.Controls.Add(rtbCurrentST)
            End If

            ' Each column's right edge is recorded as a separator. On portrait A4 an extra inch
            ' follows key 2, on landscape A4 key 3, added after the separator so it widens the gap
            ' before the next column; e.g. portrait A4 keys 0, 1, 2 give separators 3, 4.5, 6, 7.5
            ' and a final width of 8.5.
            dblStart += 1.5
            m_intNumOfSpreadSheets += 1
            m_points.Add(dblStart)

            If m_printSettings.PaperIsPortrait Then
                If m_printSettings.PapeName = "A4" Then
                    ' CDbl throws if a Spreadsheet key is not numeric.
                    If CDbl(strNum) = 2 Then
                        dblStart += 1
                    End If
                End If
            Else
                If m_printSettings.PapeName = "A4" Then
                    If CDbl(strNum) = 3 Then
                        dblStart += 1
                    End If
                End If
            End If

        Next

        ' PrintWidth ends at the last column's right edge plus any extra inch, so it grows with
        ' the number of spreadsheets.
        Me.PrintWidth = CSng(dblStart)
        lnFoot.Width = CSng(Me.PrintWidth - 0.063 + 0.025)

    End Sub

End Class
