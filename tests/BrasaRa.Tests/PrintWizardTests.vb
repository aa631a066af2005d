Imports SchedData
Imports BrasaRa
Imports Xunit

Public Class PrintWizardTests

    <Fact>
    Public Sub Preview_RunsTheScheduleReportIntoTheViewer()
        Dim strText As String = Nothing
        Dim intPages As Integer
        Using pm As New PublishManager(MakeSchedule(), Nothing)
            WithForms(Sub() pm.ShowPrintWizard(PrintDocumentType.ScheduleOfWork),
                Sub(f)
                    If TypeOf f Is frmPrintOptions Then
                        DirectCast(f, frmPrintOptions).btnPrintPreview.PerformClick()
                        f.Close()
                    ElseIf TypeOf f Is frmPreview Then
                        Dim viewer = DirectCast(f, frmPreview).Viewer1
                        intPages = viewer.Document.Pages.Count
                        strText = viewer.Document.Text
                        f.Close()
                    Else
                        ClickButton(f, "No")
                    End If
                End Sub)
        End Using
        Assert.True(intPages > 0)
        Assert.Contains("10 Groundworks", strText)
        Assert.Contains("2 Pipes", strText)
        Assert.Contains("Size: 15mm", strText)
    End Sub

End Class
