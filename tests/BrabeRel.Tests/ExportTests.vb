Imports System.IO
Imports Xunit
Imports BrabeRel

''' <summary>Export through clsPublisher.Export, answering its export options, file and "open it?" dialogs.</summary>
Public Class ExportTests
    ''' <summary>
    ''' RunExport opens the test specification and runs clsPublisher.Export inside Modal.Run. It
    ''' answers each dialog by its type: the options form gets the chosen radio button and an
    ''' optional PDF password, the file dialog gets strTarget, and a message box gets No.
    ''' </summary>
    Private Shared Function RunExport(ByVal strOption As String, ByVal strTarget As String, Optional ByVal strPassword As String = "") As Modal
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Dim objModal As New Modal()
        ' The view is handed to the publisher and disposed as soon as the export returns, so each
        ' call builds its own.
        Using uc As New ucDocumentView()
            Dim objPublisher As New clsPublisher(New SpecData2.Workspace(), objSpec, uc)
            objModal.Run(Sub() objPublisher.Export(New SpecData2.Workspace(), Options.Defaults(), Nothing),
                Sub(f As Form)
                    If TypeOf f Is frmExportOptions Then
                        ' An empty strOption clicks nothing and leaves the dialog's preselected
                        ' choice, which SpecificationCopy_AsPreselected_IsWrittenOnOK relies on.
                        If strOption <> "" Then Modal.Find(Of RadioButton)(f, strOption).PerformClick()
                        If strPassword <> "" Then
                            Modal.Find(Of CheckBox)(f, "chkPdfPasswordProtect").Checked = True
                            Modal.Find(Of TextBox)(f, "txtPdfPassword").Text = strPassword
                            Modal.Find(Of TextBox)(f, "txtPdfPassword2").Text = strPassword
                        End If
                        ' Pressed once the tick is over, so that a message box it opens is answered too.
                        f.BeginInvoke(New MethodInvoker(AddressOf Modal.Find(Of Button)(f, "btnOK").PerformClick))
                    ElseIf f.GetType().Name = "DialogForm" Then
                        Modal.ChooseFile(f, strTarget)
                    ElseIf f.GetType().Name = "MessageBoxForm" Then
                        Modal.Click(f, "No")
                    End If
                End Sub)
        End Using
        Return objModal
    End Function

    ''' <summary>
    ''' The output goes beside the file that SpecFile.Write returns; ".pdf", for example, gives
    ''' Out.pdf in that folder.
    ''' </summary>
    Private Shared Function Target(ByVal strExt As String) As String
        Return Path.Combine(Path.GetDirectoryName(SpecFile.Write()), "Out" & strExt)
    End Function

    <Fact>
    Public Sub Pdf_WithPassword_IsEncrypted()
        Dim strFile As String = Target(".pdf")
        RunExport("radPDF", strFile, "secret1")
        ' Reading the bytes as ASCII is enough, because the %PDF header and the /Encrypt key are
        ' both ASCII tokens in a PDF file.
        Dim strPdf As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(strFile))
        Assert.StartsWith("%PDF", strPdf)
        Assert.Contains("/Encrypt", strPdf)
    End Sub

    ''' <summary>
    ''' Each row gives the radio button, the extension and a text the output must hold; "{\rtf"
    ''' opens every RTF file.
    ''' </summary>
    <Theory>
    <InlineData("radRTF", ".rtf", "{\rtf")>
    <InlineData("radTXT", ".txt", "Build a school.")>
    Public Sub RtfAndText_HoldTheClauses(ByVal strOption As String, ByVal strExt As String, ByVal strExpected As String)
        Dim strFile As String = Target(strExt)
        RunExport(strOption, strFile)
        Dim strText As String = File.ReadAllText(strFile)
        Assert.Contains(strExpected, strText)
        Assert.Contains("The project", strText)
    End Sub

    <Theory>
    <InlineData("radKeyNoteText", ".txt")>
    <InlineData("radKeyNoteSPC", ".spc")>
    Public Sub Keynotes_ListSectionsAndClauses(ByVal strOption As String, ByVal strExt As String)
        Dim strFile As String = Target(strExt)
        RunExport(strOption, strFile)
        Dim strText As String = File.ReadAllText(strFile)
        Assert.Contains("PROJECT PARTICULARS", strText)
        Assert.Contains("A10/110", strText)
        Assert.Contains("THE PROJECT", strText)
    End Sub

    ' The specification copy is the option selected when the dialog opens: OK takes it as it is.
    <Fact>
    Public Sub SpecificationCopy_AsPreselected_IsWrittenOnOK()
        ' Only the file's existence is checked.
        Dim strFile As String = Target(".spec")
        RunExport("", strFile)
        Assert.True(File.Exists(strFile))
    End Sub

    <Fact>
    Public Sub SpecificationCopy_RemovesUserGuidance()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Dim strCopy As String = Path.Combine(Path.GetDirectoryName(objSpec.FileName), "Copy.spec")
        Dim colSections As New ArrayList From {SpecFile.Section("A", "10")}
        ' The publisher is bypassed: clsSpecExporter runs directly with section A 10 alone and the
        ' RemoveUserGuidance option, so the only dialog answered is the file dialog.
        Dim objExporter As New clsSpecExporter(New SpecData2.Workspace(), objSpec, colSections, clsSpecExporter.ExportOptions.RemoveUserGuidance)
        Dim bDone As Boolean
        Dim objModal As New Modal()
        ' Run calls the job on this thread, so bDone holds ExportSpecification's result once Run
        ' returns.
        objModal.Run(Sub() bDone = objExporter.ExportSpecification(), Sub(f) If f.GetType().Name = "DialogForm" Then Modal.ChooseFile(f, strCopy))
        Assert.True(bDone)
        ' The copy must hold a single worksection in group A, matching the one section passed in.
        Dim objCopy As SpecData2.Specification = New SpecData2.Workspace().OpenSpecification(strCopy, "")
        Assert.Equal(1, objCopy.Groups.Item("A").Worksections.Count)
        ' The copy's raw text is searched: the Own note text must be gone while the Library note
        ' text stays.
        Dim strXml As String = File.ReadAllText(strCopy)
        Assert.DoesNotContain("Own note", strXml)
        Assert.Contains("Library note", strXml)
    End Sub
End Class
