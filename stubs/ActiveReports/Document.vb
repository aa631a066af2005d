' Part of the ActiveReports stand-in (see ActiveReport.vb): the run's output. A Document holds
' Pages; each Page records the printed sections' control values and the drawing calls made on it.
Imports System.Collections.ObjectModel
Imports System.Drawing.Printing
Imports System.Text

Namespace Document

    Public Enum PageOrientation
    [Default]
    Portrait
    Landscape
    End Enum

    Public Class Margins
        Public Sub New()
        End Sub

        Public Sub New(ByVal left As Single, ByVal right As Single, ByVal top As Single, ByVal bottom As Single)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom
        End Sub

        Public Property Left As Single
        Public Property Right As Single
        Public Property Top As Single
        Public Property Bottom As Single

        Friend Function Clone() As Margins
            Return New Margins(Left, Right, Top, Bottom)
        End Function
    End Class

    Public Enum PageItemKind
        Control
        Text
        Line
        Rect
    End Enum

    ''' <summary>One thing recorded on a page: a printed control's value or a drawing call (inches).</summary>
    Public Class PageItem
        Public Property Kind As PageItemKind
        Public Property Section As String = ""
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Bounds As RectangleF
        Public Property Font As Font
        Public Property Color As Color = Color.Black
        Public Property Alignment As TextAlignment
    End Class

    ''' <summary>A recorded page and the drawing members the reports call after the run.</summary>
    Public Class Page
        Private ReadOnly m_items As New List(Of PageItem)

        Public Sub New()
            Me.New(8.5F, 11, New Margins(1, 1, 1, 1))
        End Sub

        Friend Sub New(ByVal width As Single, ByVal height As Single, ByVal margins As Margins)
            Me.Width = width
            Me.Height = height
            Me.Margins = margins.Clone()
        End Sub

        Public Property Width As Single
        Public Property Height As Single
        Public Property Margins As Margins
        Public Property Font As Font = New Font("Arial", 10)
        Public Property ForeColor As Color = Color.Black
        Public Property BackColor As Color = Color.Transparent
        Public Property PenWidth As Single = 1
            Public Property LineColor As Color = Color.Black
        Public Property TextAlignment As TextAlignment = TextAlignment.Left
        Public Property VerticalTextAlignment As VerticalTextAlignment = VerticalTextAlignment.Top
        Public Property Orientation As PageOrientation = PageOrientation.Default

        Public ReadOnly Property Items As List(Of PageItem)
            Get
                Return m_items
            End Get
        End Property

        ''' <summary>The page's text: every recorded value and drawn text, one a line, in recording order.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim sb As New StringBuilder()
                For Each it As PageItem In m_items
                    If it.Text <> "" Then sb.AppendLine(it.Text)
                Next
                Return sb.ToString()
            End Get
        End Property

        Friend Sub AddSection(ByVal sec As ReportSection, ByVal top As Single, ByVal pageNumber As Integer)
            For Each c As ARControl In sec.Controls
                ' Subreport controls add nothing to the page in this stub, unlike ActiveReports,
                ' where a subreport's own printed content appears on its parent page.
                If Not c.Visible OrElse TypeOf c Is SubReport Then Continue For
                Dim it As New PageItem With {.Kind = PageItemKind.Control, .Section = sec.Name, .Name = c.Name,
                    .Text = c.PrintedText(), .Bounds = New RectangleF(Margins.Left + c.Left, top + c.Top, c.Width, c.MeasureHeight())}
                Dim tc As TextControl = TryCast(c, TextControl)
                If tc IsNot Nothing Then it.Font = tc.Font : it.Color = tc.ForeColor : it.Alignment = tc.Alignment
                Dim rt As RichTextBox = TryCast(c, RichTextBox)
                If rt IsNot Nothing Then it.Font = rt.Font : it.Color = rt.ForeColor
                Dim ln As Line = TryCast(c, Line)
                If ln IsNot Nothing Then
                    it.Kind = PageItemKind.Line
                    it.Bounds = RectangleF.FromLTRB(Margins.Left + ln.X1, top + ln.Y1, Margins.Left + ln.X2, top + ln.Y2)
                    it.Color = ln.LineColor
                End If
                m_items.Add(it)
            Next
        End Sub

        Public Sub DrawText(ByVal text As String, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            m_items.Add(New PageItem With {.Kind = PageItemKind.Text, .Text = If(text, ""), .Bounds = New RectangleF(x, y, width, height),
                .Font = Font, .Color = ForeColor, .Alignment = TextAlignment})
        End Sub

        Public Sub DrawText(ByVal text As String, ByVal bounds As RectangleF)
            DrawText(text, bounds.X, bounds.Y, bounds.Width, bounds.Height)
        End Sub

        ''' <summary>
        ''' Only the two end points and ForeColor are recorded, and PenWidth is never read, so
        ''' recorded lines and rectangles always paint and export with a fixed thin pen, whereas the
        ''' library draws them with the page's pen width.
        ''' </summary>
        Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            m_items.Add(New PageItem With {.Kind = PageItemKind.Line, .Bounds = RectangleF.FromLTRB(x1, y1, x2, y2), .Color = ForeColor})
        End Sub

        Public Sub DrawLine(ByVal p1 As PointF, ByVal p2 As PointF)
            DrawLine(p1.X, p1.Y, p2.X, p2.Y)
        End Sub

        Public Sub DrawRect(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            m_items.Add(New PageItem With {.Kind = PageItemKind.Rect, .Bounds = New RectangleF(x, y, width, height), .Color = ForeColor})
        End Sub

        Public Sub DrawRect(ByVal bounds As RectangleF)
            DrawRect(bounds.X, bounds.Y, bounds.Width, bounds.Height)
        End Sub

        ''' <summary>Paints the recorded items (inches) on a graphics surface.</summary>
        Friend Sub Paint(ByVal g As Graphics, ByVal dpi As Single)
            For Each it As PageItem In m_items
                Dim r As New RectangleF(it.Bounds.X * dpi, it.Bounds.Y * dpi, it.Bounds.Width * dpi, it.Bounds.Height * dpi)
                Select Case it.Kind
                    Case PageItemKind.Line
                        Using p As New Pen(it.Color)
                            g.DrawLine(p, r.Left, r.Top, r.Right, r.Bottom)
                        End Using
                    Case PageItemKind.Rect
                        Using p As New Pen(it.Color)
                            g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                        End Using
                    Case Else
                        If it.Text = "" Then Continue For
                        Using b As New SolidBrush(it.Color)
                            g.DrawString(it.Text, If(it.Font, SystemFonts.DefaultFont), b, r)
                        End Using
                End Select
            Next
        End Sub
    End Class

    Public Class PagesCollection
        Inherits Collection(Of Page)

        Public Sub InsertRange(ByVal index As Integer, ByVal pages As IEnumerable(Of Page))
            For Each p As Page In New List(Of Page)(pages)
                Insert(index, p)
                index += 1
            Next
        End Sub
    End Class

    Public Class Bookmark
        Public Sub New()
        End Sub

        Public Sub New(ByVal label As String, ByVal pageNumber As Integer)
            Me.Label = label
            Me.PageNumber = pageNumber
        End Sub
        Public Property Label As String
        Public Property PageNumber As Integer
        Public Property Offset As Single
    End Class

    Public Class BookmarksCollection
        Inherits Collection(Of Bookmark)

        Public Overloads Function Add(ByVal label As String) As Bookmark
            Return Add(label, 1)
        End Function

        Public Overloads Function Add(ByVal label As String, ByVal pageNumber As Integer) As Bookmark
            Dim b As New Bookmark(label, pageNumber)
            MyBase.Add(b)
            Return b
        End Function
    End Class

    ''' <summary>The document's printer: a PrintDocument that paints the recorded pages.</summary>
    Public Class Printer
        Inherits PrintDocument
        Private m_doc As Document
        Private m_next As Integer

        Friend Sub New(ByVal doc As Document)
            m_doc = doc
        End Sub

        Public Property PaperKind As PaperKind = PaperKind.Letter
        Public Property Landscape As Boolean

        ''' <summary>Pages painted by the last Print.</summary>
        Public Property PagesPrinted As Integer

        ''' <summary>Runs the print events with each page painted on a bitmap (no printer needed).</summary>
        Friend Sub PrintOffscreen()
            Dim args As New PrintEventArgs()
            OnBeginPrint(args)
            Dim bMore As Boolean = True
            While bMore AndAlso Not args.Cancel
                Using bmp As New Bitmap(850, 1100), g As Graphics = Graphics.FromImage(bmp)
                    Dim e As New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
                    OnPrintPage(e)
                    bMore = e.HasMorePages
                End Using
            End While
            OnEndPrint(args)
        End Sub

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            m_next = 0
            PagesPrinted = 0
            MyBase.OnBeginPrint(e)
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            If m_next < m_doc.Pages.Count Then
                ' Print units are hundredths of an inch.
                m_doc.Pages(m_next).Paint(e.Graphics, 100)
                m_next += 1
                PagesPrinted += 1
            End If
            e.HasMorePages = m_next < m_doc.Pages.Count
        End Sub
    End Class

    ''' <summary>The pages, bookmarks and printer of a run.</summary>
    Public Class Document
        Implements IDisposable

        Private ReadOnly m_pages As New PagesCollection()
        Private ReadOnly m_bookmarks As New BookmarksCollection()
        Private ReadOnly m_printer As Printer

        Public Sub New()
            m_printer = New Printer(Me)
        End Sub

        Public ReadOnly Property Pages As PagesCollection
            Get
                Return m_pages
            End Get
        End Property

        Public ReadOnly Property Bookmarks As BookmarksCollection
            Get
                Return m_bookmarks
            End Get
        End Property

        Public ReadOnly Property Printer As Printer
            Get
                Return m_printer
            End Get
        End Property

        ''' <summary>All pages' text, pages separated by a form feed.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim sb As New StringBuilder()
                For i As Integer = 0 To m_pages.Count - 1
                    If i > 0 Then sb.Append(vbFormFeed)
                    sb.Append(m_pages(i).Text)
                Next
                Return sb.ToString()
            End Get
        End Property

        Public Sub Print()
            Print(True, True)
        End Sub

        Public Function Print(ByVal showPrintDialog As Boolean, ByVal showPrintProgressDialog As Boolean) As Boolean
            Return Print(showPrintDialog, showPrintProgressDialog, False)
        End Function

        ''' <summary>Prints through System.Drawing.Printing; with no printer installed the pages are painted off-screen.</summary>
        Public Function Print(ByVal showPrintDialog As Boolean, ByVal showPrintProgressDialog As Boolean, ByVal usePrintingThread As Boolean) As Boolean
            If showPrintDialog AndAlso PrinterSettings.InstalledPrinters.Count > 0 Then
                Using dlg As New PrintDialog() With {.Document = m_printer}
                    If dlg.ShowDialog() <> DialogResult.OK Then Return False
                End Using
            End If
            If PrinterSettings.InstalledPrinters.Count = 0 Then
                m_printer.PrintOffscreen()
            Else
                m_printer.Print()
            End If
            Return True
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_printer.Dispose()
        End Sub
    End Class

End Namespace
