Imports Xunit
Imports BrabeRel

Public Class ReportTests
    <Fact>
    Public Sub Preview_RunsSelectedSectionToPages()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Dim colSections As New Collection From {SpecFile.Section("A", "10")}
        Dim objReport As New arMainReport(objSpec, colSections, Nothing, Nothing)
        objReport.Run()
        Dim strText As String = String.Join(vbLf, objReport.Document.Pages.Cast(Of DataDynamics.ActiveReports.Document.Page).Select(Function(p) p.Text))
        Assert.Contains("Project particulars", strText)
        Assert.DoesNotContain("Tender and contract documents", strText)
    End Sub
End Class
