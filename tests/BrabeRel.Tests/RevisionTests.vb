Imports Xunit
Imports BrabeRel

Public Class RevisionTests
    <Fact>
    Public Sub CreateRevision_StampsTheChangedSection()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Dim objModal As New Modal()
        ' Only section 10 of group A is passed. In SPEC_XML it is the worksection marked Modified
        ' and it has no Revision element yet, so the single revision asserted below must be the
        ' first one it gets.
        Using frm As New frmRevisionsPublish(objSpec, New Collection From {SpecFile.Section("A", "10")})
            frm.Show()
            Modal.Find(Of TextBox)(frm, "txtPurpose").Text = "Tender issue"
            objModal.Run(Sub() Modal.Find(Of Button)(frm, "btnCreateNewRevisionNow").PerformClick(), Sub(f) Modal.Click(f, "OK"))
            frm.Close()
        End Using
        Dim objSection As SpecData2.Worksection = objSpec.Groups.Item("A").Worksections.Item("10")
        Assert.Equal(1, objSection.Revisions.Count)
        Assert.Equal("Tender issue", objSection.Revisions.Item(1).Label)
        Assert.False(objSection.Revisions.IsRevisionValid)
        ' The second handler given to Run answers the success window with OK, and the test then
        ' looks for that window's text in Seen.
        Assert.Contains(objModal.Seen, Function(s) s.Contains("successfully created"))
    End Sub
End Class
