Imports DorvaBex
Imports Xunit

Public Class SqlLiteBusinessObjectMapperFactoryTests

    <Fact>
    Public Sub EntityWithoutType_LoadsAsGenericEntity()
        Using job As New TestJob()
            job.Scalar("UPDATE Entity SET Type = NULL WHERE EntityID = @id", "@id", TestJob.ClauseID)
            Dim spec As Specification = job.Open()

            Assert.IsType(Of GenericEntity)(spec.GetEntityByID(TestJob.ClauseID))
            spec.Close()
        End Using
    End Sub

End Class
