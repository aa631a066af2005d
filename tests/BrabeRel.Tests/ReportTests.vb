Imports Xunit
Imports BrabeRel

''' <summary>
''' Each test builds arMainReport directly over the opened test specification and a collection of
''' sections, runs it, and reads the text of the document it produced.
''' </summary>
Public Class ReportTests
    <Fact>
    Public Sub Preview_RunsSelectedSectionToPages()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Dim colSections As New Collection From {SpecFile.Section("A", "10")}
        Dim objReport As New arMainReport(objSpec, colSections, Nothing, Nothing)
        objReport.Run()
        ' Page texts are joined with line feeds. Only section A 10 was passed, so the other
        ' section's title must be absent.
        Dim strText As String = String.Join(vbLf, objReport.Document.Pages.Cast(Of DataDynamics.ActiveReports.Document.Page).Select(Function(p) p.Text))
        Assert.Contains("Project particulars", strText)
        Assert.DoesNotContain("Tender and contract documents", strText)
    End Sub

    <Fact>
    Public Sub Preview_RevisionSummaries_ListTheRevisionsAndTheClauseChanges()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        ' Worksection A 20 gets a new revision before the report runs. The options turn on the
        ' separator, the clause changes and the revision history, and the assertions look for the
        ' revision's date, label and clause changes.
        objSpec.Groups.Item("A").Worksections.Item("20").CreateRevision("Contract", "B")
        Dim objOptions As New clsPrintOptions(bShowSectionSeparator:=True, bShowClauseChanges:=True, bShowSectionRevisionHistory:=True)
        Dim objReport As New arMainReport(objSpec, New Collection From {SpecFile.Section("A", "20")}, Nothing, objOptions)
        objReport.Run()
        Dim strText As String = objReport.Document.Text
        Assert.Contains("31st Jan 2020", strText)
        Assert.Contains("Contract", strText)
        Assert.Contains("Clause amendments in revision B", strText)
        Assert.Contains("Revised", strText)
    End Sub

    <Fact>
    Public Sub Preview_TenderSummary_PrintsACreditWithItsSign()
        Dim xmlTS As New Xml.XmlDocument()
        xmlTS.LoadXml("<TenderSummary CurrencySymbol=""£""><TSItem Type=""User""><Code/><Title>Discount</Title><Revision/><Cost>-500</Cost></TSItem></TenderSummary>")
        Dim objOptions As New clsPrintOptions(bIncludeTenderSummary:=True, xmlTenderSummary:=xmlTS)
        Dim objReport As New arMainReport(SpecFile.Open(), New Collection From {SpecFile.Section("A", "10")}, Nothing, objOptions)
        ' The culture is set to en-GB only while Run works, and it is restored in Finally even if
        ' Run throws. This fixes how the cost is formatted, so a credit of -500 must print as
        ' -500.00 with its sign.
        Dim objCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            objReport.Run()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = objCulture
        End Try
        Dim strText As String = objReport.Document.Text
        Assert.Contains("Discount", strText)
        Assert.Contains("-500.00", strText)
    End Sub

    <Fact>
    Public Sub Preview_RevisionHighlights_PrintsAClauseNumberRepeatedBesideItsSuffixedTwin()
        Dim strFile As String = SpecFile.Write()
        ' A second revision is spliced into the fixture XML. It lists clause 3.1, then 3.11, then
        ' 3.1 again, so a clause number repeats beside one that extends it, and the clause text
        ' must still reach the report.
        IO.File.WriteAllText(strFile, SpecFile.SPEC_XML.Replace("</Revision></Worksection>", "</Revision><Revision Code=""B"" Label=""Contract"" Title=""Contract"" DateTime=""2020-02-28"">" &
            "<Clause id=""3.1"" title=""T"" previousStatus=""1"" status=""1"" userClause=""False""/><Clause id=""3.11"" title=""T"" previousStatus=""1"" status=""1"" userClause=""False""/>" &
            "<Clause id=""3.1"" title=""T"" previousStatus=""1"" status=""1"" userClause=""False""/></Revision></Worksection>"))
        Dim objOptions As New clsPrintOptions(bShowClauseRevisionHighlights:=True)
        Dim objReport As New arMainReport(New SpecData2.Workspace().OpenSpecification(strFile, ""), New Collection From {SpecFile.Section("A", "20")}, Nothing, objOptions)
        objReport.Run()
        Assert.Contains("Single stage.", objReport.Document.Text)
    End Sub
End Class
