Imports SchedData
Imports Xunit

''' <summary>The shipped style preview page against the style sheets whose styles it shows.</summary>
Public Class PreviewPageTests

    <Fact>
    Public Sub StylesPreview_HasADivForEveryStyleAndTheAnchorsAndScriptTheFormUses()
        ' The page is read from the assembly's resources, so the check runs against the page that
        ' ships with the program.
        Dim strPage As String = BrasaRa.My.Resources.Resources.stylesPreview
        Dim sheets As New List(Of clsPrintStyleSheet) From {
            MakeSchedule().GetNamedPrintStyleSheet("ScheduleOfWork"), MakePrelims().GetNamedPrintStyleSheet("Prelims")}
        For Each sheet As clsPrintStyleSheet In sheets
            ' Each style of both sheets, schedule and prelims, needs a div named divStyle followed
            ' by the style name, for example divStyleSection. A style added to either sheet
            ' without its div fails here.
            For Each strStyle As String In sheet.GetListOfStyles()
                Assert.Contains("name=""divStyle" & strStyle & """", strPage)
            Next
        Next
        For Each strAnchor As String In {"jumpFP", "jumpTOC", "jumpMD"}
            Assert.Contains("id=""" & strAnchor & """", strPage)
        Next
        Assert.Contains("function setUpPage(", strPage)
        ' window.external is how a hosted page calls back into its form, so these names must match
        ' what the form exposes to the page.
        Assert.Contains("window.external.OFS_StylesSetUP()", strPage)
        Assert.Contains("window.external.OFS_StylesItemClicked(", strPage)
    End Sub

End Class
