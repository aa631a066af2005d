' Part of the ActiveReports stand-in (see ActiveReport.vb): plain text to and from RTF.
Imports System.Text

Friend Module RtfText

    Private ReadOnly SkippedGroups As String() = {"fonttbl", "colortbl", "stylesheet", "info", "pict", "header", "footer", "listtable", "listoverridetable", "rsidtbl", "generator", "xmlnstbl", "themedata", "latentstyles", "datastore"}

    ''' <summary>The plain text of an RTF string (paragraphs become line breaks).</summary>
    Public Function ToPlain(ByVal rtf As String) As String
        If String.IsNullOrEmpty(rtf) Then Return ""
        Dim sb As New StringBuilder()
        Dim skipDepth As New Stack(Of Boolean)
        Dim skipping As Boolean = False
        Dim ucSkip As Integer = 1
        Dim i As Integer = 0
        While i < rtf.Length
            Dim ch As Char = rtf(i)
            Select Case ch
                Case "{"c
                    skipDepth.Push(skipping)
                    i += 1
                Case "}"c
                    skipping = If(skipDepth.Count > 0, skipDepth.Pop(), False)
                    i += 1
                Case "\"c
                    i += 1
                    If i >= rtf.Length Then Exit While
                    Dim nc As Char = rtf(i)
                    If nc = "\"c OrElse nc = "{"c OrElse nc = "}"c Then
                        If Not skipping Then sb.Append(nc)
                        i += 1
                    ElseIf nc = "'"c Then
                        If Not skipping AndAlso i + 2 < rtf.Length + 1 Then
                            Dim code As Integer = Convert.ToInt32(rtf.Substring(i + 1, 2), 16)
                            ' Hex escapes are always decoded as Windows-1252, whatever code page
                            ' the document declares with \ansicpg. A reader that honours that
                            ' control word would use the declared code page.
                            sb.Append(Encoding.GetEncoding(1252).GetString(New Byte() {CByte(code)}))
                        End If
                        i += 3
                    ElseIf nc = "*"c Then
                        skipping = True
                        i += 1
                    ElseIf Char.IsLetter(nc) Then
                        Dim start As Integer = i
                        While i < rtf.Length AndAlso Char.IsLetter(rtf(i))
                            i += 1
                        End While
                        Dim word As String = rtf.Substring(start, i - start)
                        Dim numStart As Integer = i
                        If i < rtf.Length AndAlso (rtf(i) = "-"c OrElse Char.IsDigit(rtf(i))) Then
                            i += 1
                            While i < rtf.Length AndAlso Char.IsDigit(rtf(i))
                                i += 1
                            End While
                        End If
                        Dim param As String = rtf.Substring(numStart, i - numStart)
                        If i < rtf.Length AndAlso rtf(i) = " "c Then i += 1
                        If Array.IndexOf(SkippedGroups, word) >= 0 Then skipping = True
                        If skipping Then Continue While
                        Select Case word
                            ' Only these control words add text. Fonts, sizes, colours and
                            ' paragraph formatting are all dropped, so the plain text keeps none
                            ' of the layout a rich text control would render.
                            Case "par", "line", "row" : sb.Append(vbCrLf)
                            Case "tab", "cell" : sb.Append(vbTab)
                            Case "uc" : ucSkip = CInt(param)
                            Case "u"
                                Dim n As Integer = CInt(param)
                                If n < 0 Then n += 65536
                                sb.Append(ChrW(n))
                                i = SkipFallback(rtf, i, ucSkip)
                            Case "emdash" : sb.Append(ChrW(8212))
                            Case "endash" : sb.Append(ChrW(8211))
                            Case "bullet" : sb.Append(ChrW(8226))
                        End Select
                    Else
                        i += 1
                    End If
                Case vbCr, vbLf
                    i += 1
                Case Else
                    If Not skipping Then sb.Append(ch)
                    i += 1
            End Select
        End While
        Return sb.ToString().TrimEnd(ControlChars.Cr, ControlChars.Lf)
    End Function

    Private Function SkipFallback(ByVal rtf As String, ByVal i As Integer, ByVal count As Integer) As Integer
        For k As Integer = 1 To count
            If i >= rtf.Length Then Exit For
            If rtf(i) = "\"c AndAlso i + 1 < rtf.Length AndAlso rtf(i + 1) = "'"c Then
                i += 4
            ElseIf rtf(i) <> "\"c AndAlso rtf(i) <> "{"c AndAlso rtf(i) <> "}"c Then
                i += 1
            End If
        Next
        Return i
    End Function

    ''' <summary>Escapes plain text for use inside RTF.</summary>
    Public Function Escape(ByVal text As String) As String
        Dim sb As New StringBuilder()
        For Each ch As Char In text
            Select Case ch
                Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                Case ControlChars.Lf : sb.Append("\par ")
                Case ControlChars.Cr
                Case ControlChars.Tab : sb.Append("\tab ")
                Case Else
                    If AscW(ch) > 127 Then sb.Append("\u" & AscW(ch).ToString() & "?") Else sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>A minimal RTF document holding the text.</summary>
    Public Function FromPlain(ByVal text As String) As String
        Return "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 " & Escape(text) & "}"
    End Function
End Module
