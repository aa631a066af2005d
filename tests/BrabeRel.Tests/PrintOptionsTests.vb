Imports Xunit
Imports BrabeRel

Public Class PrintOptionsTests
    Private Shared Function NewForm(ByVal objSpec As SpecData2.Specification) As frmPrintOptions
        Return New frmPrintOptions(Nothing, objSpec, modPublicMethods.enuOperationType.ShowPrintOptions)
    End Function

    <Fact>
    Public Sub Open_ListsTheSpecificationsSections()
        Using frm As frmPrintOptions = NewForm(SpecFile.Open())
            frm.Show()
            Dim lv As ListView = Modal.Find(Of ListView)(frm, "lvSections")
            Dim colText As List(Of String) = lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToList()
            Assert.Equal(2, lv.Items.Count)
            Assert.Contains(colText, Function(s) s.Contains("Tender and contract documents"))
            frm.Close()
        End Using
    End Sub
End Class
