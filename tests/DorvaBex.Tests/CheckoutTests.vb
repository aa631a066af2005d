Imports DorvaBex
Imports Xunit

''' <summary>
''' Checkout locks are seen through the job file, so a second Specification on the same job sees the
''' first one's lock; the test plays two people by switching the shared LoggedInUser between calls.
''' </summary>
Public Class CheckoutTests

    <Fact>
    Public Sub CheckoutEntities_IsSeenByAnotherUserOfTheFile_UntilCheckedIn()
        Using job As New TestJob()
            Dim specA As Specification = job.Open()
            Dim clauseA As Entity = specA.GetEntityByID(TestJob.ClauseID)
            Entity.CheckoutEntities(New List(Of Entity) From {clauseA}, specA)
            Assert.Equal("tester@example.org", clauseA.CheckedOutUserId)
            Assert.Equal(1, clauseA.CheckedOutLockCount)

            ' Switching LoggedInUser before opening specB makes the next checkout come from
            ' another user; the assert after it shows the existing lock is kept, not replaced.
            QUAVOVEXSpecMan.LoggedInUser = New User("other@example.org", "other", Nothing, 7)
            Dim specB As Specification = job.Open()
            Dim clauseB As Entity = specB.GetEntityByID(TestJob.ClauseID)
            Entity.CheckoutEntities(New List(Of Entity) From {clauseB}, specB)
            Assert.Equal("tester@example.org", clauseB.CheckedOutUserId)

            ' Check-in is done as the lock's owner. specB's object still holds the old lock until
            ' UpdateCheckedOutInformation rereads it, which returns False here and clears the
            ' user.
            QUAVOVEXSpecMan.LoggedInUser = New User("tester@example.org", "tester", Nothing, 7)
            Entity.CheckinEntities(New List(Of Entity) From {clauseA}, specA)
            Assert.Null(clauseA.CheckedOutUserId)
            Assert.False(clauseB.UpdateCheckedOutInformation())
            Assert.Null(clauseB.CheckedOutUserId)
            specA.Close()
            specB.Close()
        End Using
    End Sub

End Class

Public Class LockedItemsTests

    <Fact>
    Public Sub GetAllLockedItems_ListsCheckedOutClauseAndEditorFlag()
        Using job As New TestJob()
            Dim spec As Specification = job.Open()
            Entity.CheckoutEntities(New List(Of Entity) From {spec.GetEntityByID(TestJob.ClauseID)}, spec)
            ' GetAllLockedItems lists entity checkouts and editor flags together; both the clause
            ' and this Spaces flag must appear under the current user.
            spec.MultiplayerManager.CreateFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.Spaces, False)

            Dim items As List(Of LockedItemWrapper) = spec.GetAllLockedItems()

            Dim clause As LockedItemWrapper = items.Single(Function(i) i.ItemID = TestJob.ClauseID)
            Assert.Equal("Facing brickwork", clause.Title)
            Assert.Equal("tester@example.org", clause.CheckedOutBy)
            Assert.Equal(LockedItemWrapper.ListItemTypes.Execution, clause.ListItemType)
            Assert.Contains(items, Function(i) i.ListItemType.Equals(LockedItemWrapper.ListItemTypes.Spaces) AndAlso i.CheckedOutBy = "tester@example.org")
            spec.Close()
        End Using
    End Sub

End Class
