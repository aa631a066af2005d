Imports DorvaBex
Imports DorvaBex.Factories
Imports Xunit

''' <summary>
''' The tests run OptionsRepository directly on a connection of their own, outside the cached
''' specification.
''' </summary>
Public Class SqlLiteQueryFactoryTests

    <Fact>
    Public Sub Options_GetAndDelete_MatchOnlyTheRowWithThatKey()
        Using job As New TestJob()
            ' Two option rows exist, so Get and Delete must pick the row by key.
            job.Scalar("INSERT INTO Options (OptionKey, OptionValue) VALUES ('Validate', '<Opts/>'), ('Numbering', 'Auto')")
            ' Priming is skipped because the test works only with the repository and the raw file.
            Dim spec As Specification = job.Open(prime:=False)

            ' The repository gets a new connection opened from spec.URL, and the delete runs in a
            ' transaction that is committed before the repository is disposed.
            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(spec.URL)
                conn.Open()
                Using repo As New OptionsRepository(spec, conn)
                    Assert.Equal("Auto", repo.Get(New Options With {.OptionKey = "Numbering"}).OptionValue)
                    Using trans As IDbTransaction = conn.BeginTransaction()
                        repo.Delete(New Options With {.OptionKey = "Validate"}, trans)
                        trans.Commit()
                    End Using
                End Using
                conn.Close()
            End Using

            ' group_concat over the remaining keys returns only "Numbering", so Delete removed
            ' just the "Validate" row.
            Assert.Equal("Numbering", job.Scalar("SELECT group_concat(OptionKey) FROM Options"))
            spec.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Options_GetFromJobFileWithoutOptionsTable_LogsTheFailedRead()
        Using job As New TestJob()
            job.Scalar("DROP TABLE Options")
            Dim spec As Specification = job.Open(prime:=False)

            Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(spec.URL)
                conn.Open()
                Using repo As New OptionsRepository(spec, conn)
                    ' With the table gone, Get returns Nothing instead of throwing, and the
                    ' failure must show up in the log.
                    Assert.Null(repo.Get(New Options With {.OptionKey = "Numbering"}))
                End Using
                conn.Close()
            End Using

            Assert.Contains(job.LoggedProblems, Function(p) p.Contains("no such table: Options"))
            spec.Close()
        End Using
    End Sub

End Class
