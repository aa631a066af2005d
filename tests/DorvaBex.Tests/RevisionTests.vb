Imports DorvaBex
Imports Xunit

''' <summary>
''' The tests drive RevisionComparer with XML snapshots of the seeded clause and with clause bodies
''' stored on labels.
''' </summary>
Public Class RevisionTests

    <Fact>
    Public Sub EntityComparison_MarksChangedKeywordValue_AndLeavesSameClauseUnchanged()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim clause As Entity = spec.GetEntityByID(TestJob.ClauseID)
            spec.CacheAccessor.LoadEntityIntoCache(clause)
            ' The keyword is edited through the specification without saving, so the second GetXML
            ' call must already reflect the new value.
            Dim before As XElement = clause.GetXML()
            spec.GetKeywordByID(TestJob.ClauseKeywordID).KeywordValue = "<Txt>Designation M4</Txt>"
            Dim after As XElement = clause.GetXML()

            ' A copy of before is passed each time, so the snapshot stays intact for the
            ' same-versus-same comparison even if the comparer alters its first argument.
            Dim changed As XElement = RevisionComparer.GetEntityComparisonXML(New XElement(before), after)
            Assert.Equal("changed", changed.Element("Change").Value)
            ' The new text is expected in the last Version element, so versions are listed old
            ' before new.
            Assert.Contains("Designation M4", changed.Elements("Version").Last().Value)

            ' Two copies of one snapshot must compare as unchanged.
            Dim same As XElement = RevisionComparer.GetEntityComparisonXML(New XElement(before), New XElement(before))
            Assert.Equal("unchanged", same.Element("Change").Value)
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SystemComparison_BetweenTwoLabelsHoldingTheSameClause_ReportsItUnchanged()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Dim objSystem As SystemEntity = CType(spec.GetEntityByID(TestJob.SystemID), SystemEntity)
            spec.CacheAccessor.LoadEntityIntoCache(CType(objSystem, Entity))
            ' The clause body is taken from the system's own revision XML, matched on its ID under
            ' Root/Ents/Ents/Ent. Each label therefore stores exactly what the system produces.
            ' Single fails if the clause is missing or listed twice.
            Dim clauseXml As XElement = objSystem.GetSystemXMLForRevision().Root.Elements("Ents").Elements("Ents").Elements("Ent").
                Single(Function(e) e.Element("ID").Value = TestJob.ClauseID.ToString())
            Dim labels As New List(Of Label)
            For Each reason As String In {"Tender issue", "Construction issue"}
                Dim objLabel As Label = Label.CreateLabel(spec)
                objLabel.Reason = reason
                objLabel.Add()
                ' Each label gets its own LabelLinkInfo for the clause, both holding the same
                ' body, so the comparison has nothing to find.
                Dim link As LabelLinkInfo = LabelLinkInfo.CreateLabelLinkInfo(spec.GetEntityByID(TestJob.ClauseID), objLabel)
                link.BodyXML = clauseXml.ToString()
                link.Add()
                labels.Add(objLabel)
            Next

            ' The result must list the clause as its only entity, since the seeded system has just
            ' that one clause linked.
            Dim comparison As XElement = RevisionComparer.CompareSystemRevisionLabels(spec, objSystem, labels(0), labels(1))

            Dim clause As XElement = comparison.Element("Entities").Elements("Entity").Single()
            Assert.Equal(TestJob.ClauseID.ToString(), clause.Attribute("id").Value)
            Assert.Equal("unchanged", clause.Element("Change").Value)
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
