Imports DorvaBex
Imports Xunit

''' <summary>
''' The tests change seeded rows before Open and check the objects the library builds from them.
''' </summary>
Public Class SqlLiteBusinessObjectMapperFactoryTests

    <Fact>
    Public Sub EntityWithoutType_LoadsAsGenericEntity()
        Using job As New TestJob()
            ' Type is set to NULL before the job is opened, so the loader meets a typeless entity
            ' and must build a GenericEntity for it.
            job.Scalar("UPDATE Entity SET Type = NULL WHERE EntityID = @id", "@id", TestJob.ClauseID)
            Dim spec As Specification = job.Open()

            Assert.IsType(Of GenericEntity)(spec.GetEntityByID(TestJob.ClauseID))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ClassificationItem_LoadsItsOwnOfficeMasterValidatedDate()
        Using job As New TestJob()
            ' The two columns are given different values, so each property is shown to read its
            ' own column rather than a shared one.
            job.Scalar("UPDATE ClassificationItem SET LastQUAVOVEXValidatedDate = @q, LastOMValidatedDate = @om WHERE ClassificationItemID = @id",
                       "@q", New Date(2021, 3, 1), "@om", New Date(2022, 6, 15), "@id", TestJob.WorkSectionID)
            Dim spec As Specification = job.Open()

            Dim workSection As ClassificationItem = spec.GetClassificationItemByID(TestJob.WorkSectionID)
            Assert.Equal(New Date?(New Date(2021, 3, 1)), workSection.LastQUAVOVEXValidatedDate)
            Assert.Equal(New Date?(New Date(2022, 6, 15)), workSection.LastOMValidatedDate)
            spec.Close()
        End Using
    End Sub

End Class
