' Part of the ActiveReports stand-in (see ActiveReport.vb): exports of a run's recorded pages.
' PDF goes through PDFsharp; RTF, text and the sheet (SpreadsheetML that Excel opens) are written here.
Imports System.IO
Imports System.Text

Namespace Export

    ''' <summary>Writes a Document's recorded pages to a file or stream.</summary>
    Public MustInherit Class DocumentExport
        Public Sub Export(ByVal document As Document.Document, ByVal filePath As String)
            Using fs As New FileStream(filePath, FileMode.Create, FileAccess.Write)
                Export(document, fs)
            End Using
        End Sub

        Public MustOverride Sub Export(ByVal document As Document.Document, ByVal stream As Stream)

        ''' <summary>The page's texts, one item a line, in recording order.</summary>
        Protected Shared Function Lines(ByVal page As Document.Page) As List(Of String)
            Dim result As New List(Of String)
            For Each it As Document.PageItem In page.Items
                If it.Text <> "" Then result.AddRange(it.Text.Replace(vbCrLf, vbLf).Split(CChar(vbLf)))
            Next
            Return result
        End Function
    End Class

End Namespace

Namespace Export.Pdf

    Public Class PdfSecurity
        Public Property UserPassword As String = ""
        Public Property Encrypt As Boolean
        Public Property Use128Bit As Boolean = True
    End Class

    ''' <summary>A real PDF of the recorded pages, optionally protected by a user password.</summary>
    Public Class PdfExport
        Inherits DocumentExport

        Public Property ExportBookmarks As Boolean = True
        ''' <summary>
        ''' ConvertMetaToPng and Security.Use128Bit are never read in this stub, so the PDF comes
        ''' out the same whatever they hold, unlike the library, where they change how metafile
        ''' images are embedded and how strong the encryption is.
        ''' </summary>
        Public Property ConvertMetaToPng As Boolean
        Public ReadOnly Property Security As New PdfSecurity()

        Public Overrides Sub Export(ByVal document As Document.Document, ByVal stream As Stream)
            PdfWriter.Write(document, stream, Me)
        End Sub
    End Class

    ''' <summary>Keeps PDFsharp's types in one place.</summary>
    Friend Module PdfWriter
        Private Class FontFiles
            Implements PdfSharp.Fonts.IFontResolver

            Private Shared ReadOnly Folders As String() = {"/usr/share/fonts/truetype/dejavu", Environment.GetFolderPath(Environment.SpecialFolder.Fonts)}
            Private Shared ReadOnly Regular As String() = {"DejaVuSans.ttf", "arial.ttf"}
            Private Shared ReadOnly Bold As String() = {"DejaVuSans-Bold.ttf", "arialbd.ttf"}

            Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
                Return New PdfSharp.Fonts.FontResolverInfo(If(isBold, "B", "R"))
            End Function

            Public Function GetFont(ByVal faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
                For Each folder As String In Folders
                    For Each f As String In If(faceName = "B", Bold, Regular)
                        Dim p As String = Path.Combine(If(folder, ""), f)
                        If File.Exists(p) Then Return File.ReadAllBytes(p)
                    Next
                Next
                Throw New FileNotFoundException("No TrueType font for PDF export.")
            End Function
        End Class

        Private ReadOnly FontLock As New Object()

        Friend Sub Write(ByVal doc As Document.Document, ByVal stream As Stream, ByVal options As PdfExport)
            SyncLock FontLock
                If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New FontFiles()
            End SyncLock
            Dim pdf As New PdfSharp.Pdf.PdfDocument()
            For Each page As Document.Page In doc.Pages
                Dim pp As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                pp.Width = PdfSharp.Drawing.XUnit.FromInch(page.Width)
                pp.Height = PdfSharp.Drawing.XUnit.FromInch(page.Height)
                Using g As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pp)
                    For Each it As Document.PageItem In page.Items
                        Dim r As New PdfSharp.Drawing.XRect(it.Bounds.X * 72, it.Bounds.Y * 72, Math.Max(1, it.Bounds.Width * 72), Math.Max(1, it.Bounds.Height * 72))
                        Dim pen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(it.Color.ToArgb()), 0.5)
                        Select Case it.Kind
                            Case Document.PageItemKind.Line
                                g.DrawLine(pen, it.Bounds.Left * 72, it.Bounds.Top * 72, it.Bounds.Right * 72, it.Bounds.Bottom * 72)
                            Case Document.PageItemKind.Rect
                                g.DrawRectangle(pen, r)
                            Case Else
                                If it.Text = "" Then Continue For
                                Dim size As Double = If(it.Font Is Nothing, 10, it.Font.SizeInPoints)
                                Dim bold As Boolean = it.Font IsNot Nothing AndAlso it.Font.Bold
                                Dim font As New PdfSharp.Drawing.XFont("Arial", size, If(bold, PdfSharp.Drawing.XFontStyleEx.Bold, PdfSharp.Drawing.XFontStyleEx.Regular))
                                Dim brush As New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(If(it.Color.A = 0, Color.Black, it.Color).ToArgb()))
                                Dim y As Double = r.Y
                                For Each line As String In it.Text.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                                    g.DrawString(line, font, brush, New PdfSharp.Drawing.XRect(r.X, y, r.Width, size * 1.2), PdfSharp.Drawing.XStringFormats.TopLeft)
                                    y += size * 1.2
                                Next
                        End Select
                    Next
                End Using
            Next
            If options.Security.Encrypt OrElse options.Security.UserPassword <> "" Then
                If options.Security.UserPassword <> "" Then pdf.SecuritySettings.UserPassword = options.Security.UserPassword
                pdf.SecuritySettings.OwnerPassword = Guid.NewGuid().ToString("N")
            End If
            If options.ExportBookmarks Then
                For Each b As Document.Bookmark In doc.Bookmarks
                    If b.PageNumber >= 1 AndAlso b.PageNumber <= pdf.PageCount Then pdf.Outlines.Add(b.Label, pdf.Pages(b.PageNumber - 1))
                Next
            End If
            If pdf.PageCount = 0 Then pdf.AddPage()
            pdf.Save(stream, False)
        End Sub
    End Module

End Namespace

Namespace Export.Rtf

    ''' <summary>RTF of the recorded pages: their texts as paragraphs, a page break between pages.</summary>
    Public Class RtfExport
        Inherits DocumentExport

        Public Overrides Sub Export(ByVal document As Document.Document, ByVal stream As Stream)
            ' Only the recorded texts are written, as plain paragraphs in one fixed font and size,
            ' while the library's RTF export keeps each control's position, font and color.
            Dim sb As New StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20" & vbCrLf)
            For i As Integer = 0 To document.Pages.Count - 1
                If i > 0 Then sb.Append("\page" & vbCrLf)
                For Each line As String In Lines(document.Pages(i))
                    sb.Append(RtfText.Escape(line)).Append("\par" & vbCrLf)
                Next
            Next
            sb.Append("}")
            Dim bytes As Byte() = Encoding.ASCII.GetBytes(sb.ToString())
            stream.Write(bytes, 0, bytes.Length)
        End Sub
    End Class

End Namespace

Namespace Export.Text

    ''' <summary>Plain text of the recorded pages in the encoding asked, a form feed between pages.</summary>
    Public Class TextExport
        Inherits DocumentExport

        Public Property Encoding As Encoding = System.Text.Encoding.Default

        Public Overrides Sub Export(ByVal document As Document.Document, ByVal stream As Stream)
            Dim w As New StreamWriter(stream, Encoding)
            For i As Integer = 0 To document.Pages.Count - 1
                If i > 0 Then w.Write(vbFormFeed)
                For Each line As String In Lines(document.Pages(i))
                    w.WriteLine(line)
                Next
            Next
            w.Flush()
        End Sub
    End Class

End Namespace

Namespace Export.Xls

    ''' <summary>A plain sheet (SpreadsheetML): one row a recorded text, a worksheet a page.</summary>
    Public Class XlsExport
        Inherits DocumentExport

        ''' <summary>
        ''' None of these three options is read in this stub, so they leave the sheet unchanged,
        ''' unlike the library, where they govern row heights, vertical spacing and merged cells.
        ''' </summary>
        Public Property AutoRowHeight As Boolean
        Public Property RemoveVerticalSpace As Boolean
        Public Property UseCellMerging As Boolean

        Public Overrides Sub Export(ByVal document As Document.Document, ByVal stream As Stream)
            ' The output is SpreadsheetML XML text, not the binary Excel workbook that the
            ' library's XlsExport writes.
            Dim w As XmlWriter = XmlWriter.Create(stream, New XmlWriterSettings() With {.Encoding = New UTF8Encoding(False), .Indent = True})
            Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
            w.WriteStartDocument()
            w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
            w.WriteStartElement("Workbook", ss)
            w.WriteAttributeString("xmlns", "ss", Nothing, ss)
            For i As Integer = 0 To document.Pages.Count - 1
                w.WriteStartElement("Worksheet", ss)
                w.WriteAttributeString("Name", ss, "Page " & (i + 1))
                w.WriteStartElement("Table", ss)
                For Each line As String In Lines(document.Pages(i))
                    w.WriteStartElement("Row", ss)
                    For Each cell As String In line.Split(CChar(vbTab))
                        w.WriteStartElement("Cell", ss)
                        w.WriteStartElement("Data", ss)
                        w.WriteAttributeString("Type", ss, "String")
                        w.WriteString(cell)
                        w.WriteEndElement()
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
            Next
            w.WriteEndElement()
            w.WriteEndDocument()
            w.Flush()
        End Sub
    End Class

End Namespace
