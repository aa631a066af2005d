Imports DorvaBex
Imports Xunit

Public Class RevisionTests

    <Fact>
    Public Sub EntityComparison_MarksChangedKeywordValue_AndLeavesSameClauseUnchanged()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            spec.CacheAccessor.LoadEntityIntoCache(clause)
            Dim before As XElement = clause.GetXML()
            spec.GetKeywordByID(TestJob.ClauseKeywordID).KeywordValue = "<Txt>Designation M4</Txt>"
            Dim after As XElement = clause.GetXML()

            Dim changed As XElement = RevisionComparer.GetEntityComparisonXML(New XElement(before), after)
            Assert.Equal("changed", changed.Element("Change").Value)
            Assert.Contains("Designation M4", changed.Elements("Version").Last().Value)

            Dim same As XElement = RevisionComparer.GetEntityComparisonXML(New XElement(before), New XElement(before))
            Assert.Equal("unchanged", same.Element("Change").Value)
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub KeywordValues_DifferOnlyWhenTheirTextDiffers()
        Assert.True(RevisionComparer.GetKeywordValuesAreIdentical(<Txt>Brick</Txt>, <Txt>Brick</Txt>))
        Assert.False(RevisionComparer.GetKeywordValuesAreIdentical(<Txt>Brick</Txt>, <Txt>Block</Txt>))
        ' An added element with no text (a new line) is not a change.
        Assert.True(RevisionComparer.GetKeywordValuesAreIdentical(<Txt>Brick</Txt>, <Txt>Brick<Nl/></Txt>))
        Assert.False(RevisionComparer.GetKeywordValuesAreIdentical(<Txt>Brick</Txt>, <Txt>Brick<B>red</B></Txt>))
    End Sub

End Class
