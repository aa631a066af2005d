Imports System.IO
Imports SchedData
Imports BrasaRa
Imports Xunit

''' <summary>Exports through the wizard in export mode (its Print button exports) and from the preview.</summary>
Public Class ExportTests

    ''' <summary>Runs the wizard in export mode, picks the option and keeps the file name offered.</summary>
    Private Shared Function ExportVia(ByVal pickOption As Action(Of frmExportOptions), ByVal strExt As String, Optional ByVal doc As iQUAVOVEXDocument = Nothing, Optional ByVal docType As PrintDocumentType = PrintDocumentType.ScheduleOfWork) As String
        ' When no document is passed, a fresh schedule is made, so each export test works on its
        ' own copy.
        doc = If(doc, MakeSchedule())
        ' Dropping the last four characters removes a three-letter extension and its dot. For
        ' example, a document at Job.sdl gives Job, which is then read back as Job.rtf or Job.txt.
        Dim strBase As String = doc.FileName.Substring(0, doc.FileName.Length - 4)
        ' The third argument True is what makes btnPrint below lead to frmExportOptions rather
        ' than to printing.
        Using pm As New PublishManager(doc, Nothing, True)
            WithForms(Sub() pm.ShowPrintWizard(docType),
                Sub(f)
                    If TypeOf f Is frmPrintOptions Then
                        DirectCast(f, frmPrintOptions).btnPrint.PerformClick()
                        f.Close()
                    ElseIf TypeOf f Is frmExportOptions Then
                        pickOption(DirectCast(f, frmExportOptions))
                        DirectCast(f, frmExportOptions).btnOK.PerformClick()
                    ElseIf IsFileDialog(f) Then
                        ' Passing Nothing keeps the file name the dialog offers, which is why the
                        ' result is read from strBase plus the extension rather than from a chosen
                        ' path.
                        ChooseFile(f, Nothing)
                    Else
                        ClickButton(f, "No", "OK")
                    End If
                End Sub)
        End Using
        ' Reading as code page 1252 matches the encoding the text export is tested for, so
        ' characters outside ASCII would compare as written.
        Return File.ReadAllText(strBase & strExt, Text.Encoding.GetEncoding(1252))
    End Function

    <Fact>
    Public Sub ExportRtf_WritesTheRegeneratedReportAsRtf()
        Dim strRtf As String = ExportVia(Sub(f) f.rbRTF.Checked = True, ".rtf")
        Assert.StartsWith("{\rtf1", strRtf)
        Assert.Contains("1 Walls", strRtf)
    End Sub

    <Fact>
    Public Sub ExportText_TransformsTheScheduleInCodePage1252()
        Dim strText As String = ExportVia(Sub(f) f.rbPlainText.Checked = True, ".txt")
        Assert.Contains("10 Groundworks", strText)
        Assert.Contains("Colour: Red", strText)
    End Sub

    <Fact>
    Public Sub ExportKeynoteText_ListsTheConstructionsUnderOneGroup()
        Dim strText As String = ExportVia(Sub(f) f.radExportKNTxt.Checked = True, ".txt")
        ' The group row pairs A with the schedule title and 1. Each construction row ends with its
        ' group key, so construction 2 Pipes appears as 2, PIPES, A with tabs between.
        Assert.Contains("A" & vbTab & "SCHEDULE OF WORK" & vbTab & "1", strText)
        Assert.Contains("2" & vbTab & "PIPES" & vbTab & "A", strText)
    End Sub

    <Fact>
    Public Sub ExportSpc_WritesNumberStarTitle()
        ' The .spc form puts a DIV line per group and writes each construction as its number, a
        ' star and its title in upper case. For example, 1 Walls becomes 1*WALLS.
        Dim strText As String = ExportVia(Sub(f) f.radExportKNSpc.Checked = True, ".spc")
        Assert.Contains("DIV 1 SCHEDULE OF WORK", strText)
        Assert.Contains("1*WALLS", strText)
    End Sub

    <Fact>
    Public Sub ExportPdfFromThePreview_IsPasswordProtected()
        Dim doc As clsScheduleDocument = MakeSchedule()
        ' Exporting from the preview keeps the document's name and only swaps .sdl for .pdf, so
        ' that is where the PDF is looked for.
        Dim strFile As String = doc.FileName.Replace(".sdl", ".pdf")
        ' Unlike ExportVia, no export flag is passed here; the PDF is reached through the
        ' preview's toolbar, not the Print button.
        Using pm As New PublishManager(doc, Nothing)
            WithForms(Sub() pm.ShowPrintWizard(PrintDocumentType.ScheduleOfWork),
                Sub(f)
                    If TypeOf f Is frmPrintOptions Then
                        DirectCast(f, frmPrintOptions).btnPrintPreview.PerformClick()
                        f.Close()
                    ElseIf TypeOf f Is frmPreview Then
                        Dim viewer = DirectCast(f, frmPreview).Viewer1
                        viewer.PerformToolClick(viewer.Toolbar.Tools.ToolById(5001))
                    ElseIf TypeOf f Is frmExportOptions Then
                        Dim eo = DirectCast(f, frmExportOptions)
                        eo.rbPDF.Checked = True
                        ' Both password boxes get the same text, and the /Encrypt check below
                        ' depends on that password being taken.
                        eo.cbPDFpassword.Checked = True
                        eo.tbPassword1.Text = "secret"
                        eo.tbPassword2.Text = "secret"
                        eo.btnOK.PerformClick()
                    ElseIf IsFileDialog(f) Then
                        ChooseFile(f, Nothing)
                    Else
                        ClickButton(f, "No", "OK")
                    End If
                End Sub)
        End Using
        Dim strPdf As String = File.ReadAllText(strFile, Text.Encoding.GetEncoding(1252))
        Assert.StartsWith("%PDF-", strPdf)
        ' In the PDF format an /Encrypt entry marks the file as encrypted, so its presence shows
        ' the password setting reached the file.
        Assert.Contains("/Encrypt", strPdf)
    End Sub

End Class
